// Stand-in for the host's COM object model (not the real product): the dialog that picks a vault among the
// stand-in's vault files on this machine (the folder of Vault.Locate), and one of its work areas when they are
// shown.
using System.Collections.Generic;
using System.IO;
using FenveTor.InnoCielo.Interop.AMVault;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public class AMOpenVaultClass : IAMOpenVaultDlg
  {
    bool showWorkPackages;

    public object SelectedVault { get; set; }
    public bool ShowDateTime { set { } }
    public bool ShowDatastores { set { } }
    public bool ShowWorkPackages { set { showWorkPackages = value; } }

    public bool Show(int parentWindow)
    {
      var links = new List<AmVaultLinkClass>();
      var names = new List<string>();
      var selected = 0;
      foreach (var file in Directory.GetFiles(Path.GetDirectoryName(Vault.Locate("vault")), "*.xml"))
      {
        Vault vault;
        try
        {
          vault = Vault.Load(file);
        }
        catch (System.InvalidOperationException)
        {
          continue; // not a vault file
        }
        var dataStore = Path.GetFileNameWithoutExtension(file);
        if (string.Equals(dataStore, (SelectedVault as IAmVaultLink)?.DataStoreName, System.StringComparison.OrdinalIgnoreCase))
        {
          selected = links.Count;
        }
        var areas = new List<string> { null };
        if (showWorkPackages)
        {
          areas.AddRange(vault.WorkAreas.ConvertAll(w => w.Name));
        }
        foreach (var area in areas)
        {
          links.Add(new AmVaultLinkClass { DataStoreName = dataStore, VaultName = vault.Name, VaultDisplayName = vault.Name, WorkPackageDisplayName = area });
          names.Add(dataStore + " - " + vault.Name + (area == null ? "" : " / " + area));
        }
      }
      var index = StandInPicker.Pick("Open Vault", names.ToArray(), selected);
      if (index < 0)
      {
        return false;
      }
      SelectedVault = links[index];
      return true;
    }
  }
}
