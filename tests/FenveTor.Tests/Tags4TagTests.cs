/*
 * Tests the tag-to-tag UI extension: its registration on the tag document type, and the page that
 * lists links between tags. Vault builds a where-used vault with four tags and two tag-to-tag
 * references. Page builds the page through the composer, reaching the composer's private presenter
 * by reflection. Links flattens a grid into sorted "name direction" strings. The UI tests drive
 * the link-management dialog inside Modal.Run's callback and assert on the messages it returns.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FenveTor.AssetManagement.UI.Tags4Tag;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using MeridianClient;
using Xunit;

namespace FenveTor.Tests
{
  /// <summary>
  /// Belongs to a shared xUnit collection, so it does not run in parallel with the other classes in
  /// that collection.
  /// </summary>
  [Collection("Excel")]
  public class Tags4TagTests
  {
    /// <summary>Tag-to-tag links shown; Pump (T1) points to Valve (T2), Motor (T3) points to Pump; Filter (T4) is free.</summary>
    static BCRepository Vault(bool tagToTagLinksShown = true)
    {
      var settings = ModelsVault.Settings();
      // This flag decides both whether registration attaches the extension to the tag type and
      // whether links between tags are shown.
      settings.referenceSet.tag2TagReferencesAreVisible = tagToTagLinksShown;
      return WhereUsedVault.Create(settings, v =>
      {
        // T3 and T4 go into folder F1; only T4 gets a TagId, "F-1", so the "F-*" searches below
        // find exactly Filter.
        v.Documents.Add(new VaultObject { Id = "T3", Name = "Motor.tag", Parent = "F1", Type = "Tag" });
        v.Documents.Add(new VaultObject { Id = "T4", Name = "Filter.tag", Parent = "F1", Type = "Tag" });
        v.Documents.Last().SetProperty("Tags.TagId", "F-1");
        // Seen from T1, R3 makes Valve an outgoing link and R4 makes Motor an incoming one.
        v.References.Add(new VaultReference { Id = "R3", Type = "RT1", Source = "T1", Destination = "T2" });
        v.References.Add(new VaultReference { Id = "R4", Type = "RT1", Source = "T3", Destination = "T1" });
      });
    }

    /// <summary>The page as the composer builds it for a licence holder (the stand-in's licence server refuses).</summary>
    static BCExtensionPageControl Page(ExtensionHost host)
    {
      // The host is set before RaiseDataInitialize, which is what creates the composer's private
      // presenter read next.
      var composer = new Tags4TagUIExtensionComposer { ExtensionHost = host };
      composer.RaiseDataInitialize(new InitializeEventArgs { Host = composer.ExtensionHost });
      var presenter = typeof(Tags4TagUIExtensionComposer).GetField("presenter", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(composer);
      var pagePresenter = presenter.GetType().GetMethod("GetDocumentListPagePresenter").Invoke(presenter, null);
      // Tags4TagForm's constructor is non-public, so Activator with NonPublic binding flags builds
      // the form around the page presenter.
      return (BCExtensionPageControl)System.Activator.CreateInstance(typeof(Tags4TagForm), BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { pagePresenter }, null);
    }

    static List<string> Links(DataGridView grid)
    {
      // Sorting makes the comparison independent of grid row order.
      return grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["_DISPLAYNAME"].Value + " " + r.Cells["RefDirection"].Value).OrderBy(l => l).ToList();
    }

    [Theory]
    [InlineData(true, 1)]
    [InlineData(false, 0)]
    public void RegistersOnTheTagTypeWhenTagToTagLinksAreShown(bool shown, int attachments)
    {
      var repository = Vault(shown);
      using (var session = new ExtensionSession(repository.Vault.FilePath, "Tags4TagUIExtension"))
      {
        // Registration shows no messages; status is 2 once registered and 0 after unregistering.
        Assert.Empty(Modal.Run(session.Register));
        Assert.Equal(2, session.Status());
        // The theory data expects one attachment to document type DT2 when tag-to-tag links are
        // shown, and none otherwise.
        Assert.Equal(attachments, session.Repository.Vault.UIExtensions.Single(x => x.Name == "Tags4TagUIExtension").AttachedTo.Count(a => a.Kind == "DocumentType" && a.Target == "DT2"));

        session.Unregister();
        Assert.Equal(0, session.Status());
      }
    }

    [Fact]
    public void ShowsTheTagsLinkedBothWaysAndLinksAndUnlinksFoundTags()
    {
      var repository = Vault();
      using (var window = new Form())
      {
        var host = WhereUsedVault.Host(repository, "T1", window);
        BCExtensionPageControl page = null;
        // Building the page reports the licence refusal checked below, yet the page is still built
        // and shown.
        var licence = Modal.Run(() => page = Page(host));
        Assert.True(WhereUsedVault.Show(page, host, window));
        var grid = Modal.Get<DataGridView>(page, "referencedDataGridView");
        // From T1, Motor links in through R4 and Valve links out through R3.
        Assert.Equal(new[] { "Motor.tag In", "Valve.tag Out" }, Links(grid));

        List<string> found = null;
        var messages = Modal.Run(() => Modal.Get<Button>(page, "manageLinksButton").PerformClick(), dialog =>
        {
          Modal.Get<TextBox>(dialog, "objectNumberTextBox").Text = "F-*";
          Modal.Get<Button>(dialog, "findButton").PerformClick();
          var foundGrid = Modal.Get<DataGridView>(dialog, "foundDataGridView");
          found = WhereUsedVault.Column(foundGrid, "_DISPLAYNAME");
          // Linking the first found row as incoming adds a reference from T4 to T1; Valve is then
          // selected and its link removed.
          foundGrid.Rows[0].Selected = true;
          Modal.Get<Button>(dialog, "createIncomingLinksButton").PerformClick();
          var referenced = Modal.Get<DataGridView>(dialog, "referencedDataGridView");
          referenced.ClearSelection();
          referenced.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["_DISPLAYNAME"].Value == "Valve.tag").Selected = true;
          Modal.Get<Button>(dialog, "removeLinkButton").PerformClick();
          dialog.Close();
        });

        Assert.Contains("client seat is not obtained", licence.Single());
        Assert.Empty(messages);
        Assert.Equal(new[] { "Filter.tag" }, found);
        // After the dialog closes, the page grid shows Valve gone and Filter added as an incoming
        // link.
        Assert.Equal(new[] { "Filter.tag In", "Motor.tag In" }, Links(grid));
        Assert.Contains(repository.Vault.References, r => r.Source == "T4" && r.Destination == "T1");
      }
    }

    [Fact]
    public void DoesNotOfferToRemoveALinkTheUserMayNoLongerEdit()
    {
      var repository = Vault();
      using (var window = new Form())
      {
        var host = WhereUsedVault.Host(repository, "T1", window);
        BCExtensionPageControl page = null;
        Modal.Run(() => page = Page(host));
        Assert.True(WhereUsedVault.Show(page, host, window));

        // Starts true so the assertion fails if the callback never reads the button state.
        var removable = true;
        var messages = Modal.Run(() => Modal.Get<Button>(page, "manageLinksButton").PerformClick(), dialog =>
        {
          Modal.Get<TextBox>(dialog, "objectNumberTextBox").Text = "F-*";
          Modal.Get<Button>(dialog, "findButton").PerformClick();
          Modal.Get<DataGridView>(dialog, "foundDataGridView").Rows[0].Selected = true;
          // The right to edit tag links is withdrawn while the dialog is open; the link then fails and the linked tags reload.
          repository.Vault.Users[0].Privileges.Remove("EditTags");
          Modal.Get<Button>(dialog, "createIncomingLinksButton").PerformClick();
          var referenced = Modal.Get<DataGridView>(dialog, "referencedDataGridView");
          referenced.ClearSelection();
          referenced.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["_DISPLAYNAME"].Value == "Valve.tag").Selected = true;
          // Read before clicking: the failed link reloads the linked tags and leaves Remove
          // disabled, so the click after it does nothing.
          removable = Modal.Get<Button>(dialog, "removeLinkButton").Enabled;
          Modal.Get<Button>(dialog, "removeLinkButton").PerformClick();
          dialog.Close();
        });

        Assert.Empty(messages);
        Assert.False(removable);
        // R3 survives because Remove stayed disabled.
        Assert.Contains(repository.Vault.References, r => r.Source == "T1" && r.Destination == "T2");
      }
    }
  }
}
