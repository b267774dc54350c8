using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.UI.Tags;
using FenveTor.AssetManagement.UICommon.UIExtensions;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using MeridianClient;
using Xunit;

namespace FenveTor.Tests
{
  public class TagsExtensionTests
  {
    static string NewVaultFile(Action<InnoCielo.Meridian.Vault> fill = null)
    {
      return TagsVault.Create(fill).Vault.FilePath;
    }

    [Fact]
    public void ClientRegistersReportsAndUnregistersTheTagsExtensions()
    {
      var file = NewVaultFile(v => v.PrivilegeDefs.Add(new InnoCielo.Meridian.VaultPrivilege { Name = "EditTags" }));
      using (var search = new ExtensionSession(file, "TagsSmartSearchUIExtension"))
      {
        Assert.Empty(Modal.Run(search.Register));
      }
      using (var tags = new ExtensionSession(file, "TagsUIExtension"))
      {
        Assert.Equal((int)RegistrationStatus.NotRegistered, tags.Status());
        Assert.Empty(Modal.Run(tags.Register));

        Assert.Equal((int)RegistrationStatus.Registered, tags.Status());
        var vault = tags.Repository.Vault;
        var tagsRef = vault.UIExtensions.Single(x => x.Name == "TagsUIExtension");
        Assert.Equal(typeof(TagsUIExtension).GUID.ToString("B"), tagsRef.Clsid, StringComparer.OrdinalIgnoreCase);
        Assert.Equal("AMDocument", tagsRef.TypeID);
        // On every document type but the tag type.
        Assert.Equal(new[] { "Class:" + (int)ObjectKind.Document, "DocumentType:DT1" }, tagsRef.AttachedTo.Select(a => a.Kind + ":" + a.Target));
        Assert.Equal(new[] { "Class:" + (int)ObjectKind.CategoryConnectedDocument },
          vault.UIExtensions.Single(x => x.Name == "TagsSmartSearchUIExtension").AttachedTo.Select(a => a.Kind + ":" + a.Target));
        Assert.Equal(new[] { "EditTags", "CreateTags", "ViewAssetManagementPages" }, vault.PrivilegeDefs.Select(p => p.Name));
        // EditTags existed before, so the new view privilege went to the roles.
        Assert.Equal(new[] { "ViewAssetManagementPages" }, vault.Roles.Single().Privileges);

        tags.Unregister();
        Assert.Equal((int)RegistrationStatus.NotRegistered, tags.Status());
        Assert.Equal(new[] { "TagsSmartSearchUIExtension" }, vault.UIExtensions.Select(x => x.Name));
      }
    }

    [Fact]
    public void WithoutALicenceThereIsNoPageAndTheSearchCommandDoesNothing()
    {
      var file = NewVaultFile();
      using (var tags = new ExtensionSession(file, "TagsUIExtension"))
      using (var search = new ExtensionSession(file, "TagsSmartSearchUIExtension"))
      {
        var messages = Modal.Run(() =>
        {
          tags.Open(tags.Repository.GetDocument("D1"));
          search.Open(search.Repository.GetDocument("D1"));
          search.Composer.RaiseCommandExecute(search.Composer.Commands.Single());
        }, form => throw new InvalidOperationException("no dialog expected: " + form.Text));

        Assert.Empty(tags.Pages);
        Assert.Equal(2, messages.Count);
        Assert.All(messages, m => Assert.Contains("client seat is not obtained", m));
      }
    }
  }
}
