using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using FenveTor.AssetManagement.UI.AutoCadTagSync;
using FenveTor.InnoCielo.Meridian;
using Xunit;

namespace FenveTor.Tests
{
  public class AutoCadTagSyncTests
  {
    static List<string> Rows(Form form)
    {
      var grid = Dialogs.Find<DataGridView>(form, "Tags");
      return grid.Rows.Cast<DataGridViewRow>()
        .Select(r => string.Join("|", new[] { "Id", "Status", "Type", "Referenced" }.Select(c => r.Cells[c].FormattedValue))).ToList();
    }

    [Fact]
    public void StandaloneSyncShowsEachTagOfTheDrawingAndTheVaultWithItsStatus()
    {
      var repository = TagSyncVault.Create(v =>
      {
        v.Documents.Add(new VaultObject { Id = "T3", Name = "Tank.tag", Parent = "F1", Type = "Tag", Properties = { new VaultProperty { Name = "Tags.TagId", Value = "X-1" } } });
        v.References.Add(new VaultReference { Id = "R1", Type = "RT1", Source = "T1", Destination = "D1" });
        v.References.Add(new VaultReference { Id = "R2", Type = "RT1", Source = "T3", Destination = "D1" });
      });
      var drawing = TagSyncVault.Drawing(repository, "D1",
        "1A0 | EQUIPMENT | Pump | 10 | 20 | TAG=P-101", "1A1 | VALVES | Valve | 30 | 20 | TAG=V-7", "1A2 | EQUIPMENT | Tank | 5 | 5 | TAG=TK-3");
      List<string> rows = null;

      using (var dialogs = new Dialogs().Answer<AutoCadTagSyncForm>(form => { rows = Rows(form); form.Close(); }))
      using (IDisposable sync = new StandaloneAutoCadTagSynchronizer(drawing, null))
      {
        ((StandaloneAutoCadTagSynchronizer)sync).ShowDialog(null);
      }

      Assert.Equal(new[] { "P-101|Ok|Pump|True", "TK-3|Only in File|Tank|False", "V-7|Not Linked|Valve|False", "X-1|Only in Vault||True" }, rows);
    }
  }
}
