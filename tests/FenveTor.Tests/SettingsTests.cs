/*
 * Exercises the environment and application-link settings editors, and the application-link
 * loader, against vaults built by ModelsVault. Each test builds a repository and drives an editor
 * through Load, Set, Validate and Write inside a using block. It then opens a second editor on the
 * same repository, or reads the stored vault properties, to check what was persisted. The
 * environment tests cover defaults, validation messages and an unreadable stored value. The
 * application-link tests cover adding, renaming and removing links, and how a stored connect
 * string is split back into connection string and password.
 */
using System.Collections.Generic;
using System.Linq;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using Xunit;
using AppLinkEditor = FenveTor.AssetManagement.Settings.ApplicationLink.Implementation.LegacySetEditor;
using AppLinkLoader = FenveTor.AssetManagement.Settings.ApplicationLink.Implementation.LegacyPropertyLoader;
using EnvironmentEditor = FenveTor.AssetManagement.Settings.Environment.Implementation.LegacySetEditor;

namespace FenveTor.Tests
{
  /// <summary>
  /// Covers the environment set editor: what Load reports, what Validate refuses, and what Write
  /// leaves in the vault.
  /// </summary>
  public class EnvironmentSettingsTests
  {
    [Fact]
    public void EditorLoadsDefaultsRefusesEmptySetAndWritesWhatReloads()
    {
      // The vault starts with no environment settings stored, so the first Load below finds
      // nothing.
      var repository = ModelsVault.Create();
      using (IEnvironmentSetEditor editor = new EnvironmentEditor(repository))
      {
        // With nothing stored, Load returns false and leaves messages null rather than an empty
        // array, and the tag set stays null.
        Assert.False(editor.Load(out var messages));
        Assert.Null(messages);
        Assert.Null(editor.TagSetEditor.Set);
        // Validating the empty set fails with ten messages, which pins how many checks fire when
        // no set is given.
        Assert.False(editor.Validate(out messages));
        Assert.Equal(10, messages.Length);

        // ModelsVault.Settings supplies a complete set; Write(false) persists it to the repository
        // that the second editor reads.
        editor.Set = ModelsVault.Settings();
        Assert.True(editor.Validate(out messages));
        editor.Write(false);
      }

      // A second editor on the same repository shows the values came back from the vault, not from
      // the first editor's memory.
      using (IEnvironmentSetEditor editor = new EnvironmentEditor(repository))
      {
        editor.Load(out _);
        Assert.False(editor.SetIsChanged);
        var set = editor.Set;
        // MeridianObjectId converts explicitly to string, so the four tag-set ids are compared by
        // their names.
        Assert.Equal(new[] { "Tag", "Tags.TagId", "Tags.Description", "Tags.TagType" },
          new MeridianObjectId[] { set.tagSet.documentType, set.tagSet.idProperty, set.tagSet.descriptionProperty, set.tagSet.objectIndicationProperty }.Select(id => (string)id));
        Assert.True(set.tagSet.newTagsFolderIsSelectable);
        Assert.Equal("Tags.Description", (string)set.documentSet.descriptionProperty);
        Assert.False(set.documentSet.globalSearchScope);
        Assert.Equal("TagRef", (string)set.referenceSet.referenceType);
        Assert.True(set.referenceSet.refenceIsIncomingForDocument);
        Assert.Equal(@"[A-Z]-\d+", set.textsearchSet.regularexpression);
      }
      // Writing also records the three tag properties, in tag-set order, in the
      // "_ObjectProperties" collection; the document type "Tag" is not among them.
      Assert.Equal(new[] { "Tags.TagId", "Tags.Description", "Tags.TagType" },
        repository.Vault.StoredCollections.Single(c => c.Name == "_ObjectProperties").Properties);
    }

    [Fact]
    public void ValidatorRefusesOneNamedPropertyForTwoRoles()
    {
      var set = ModelsVault.Settings();
      // The description property gets the id property's name in other letter case, and validation
      // still treats the two as one property in two roles.
      set.tagSet.descriptionProperty = (MeridianPropertyId)"TAGS.TAGID";
      using (IEnvironmentSetEditor editor = new EnvironmentEditor(ModelsVault.Create()))
      {
        editor.Set = set;
        Assert.False(editor.Validate(out var messages));
        Assert.Equal(new[] { "Properties are incompatible with each other." }, messages);
      }
    }

    [Fact]
    public void StoredValueThatIsNoXmlIsReportedAndGivesDefaults()
    {
      // The stored general settings value is an unclosed element, so parsing it as XML fails.
      var repository = ModelsVault.Create(v => v.SetProperty("psMaximoLinkSettings.GeneralSettingsXML_MEMO", "<GeneralSettings>"));
      using (IEnvironmentSetEditor editor = new EnvironmentEditor(repository))
      {
        // Load returns true once a stored value exists, even an unreadable one; the single message
        // names the failure and the set falls back to one with a null tag set.
        Assert.True(editor.Load(out var messages));
        Assert.Contains("Cannot load Xml from the property value.", messages.Single());
        Assert.Null(editor.Set.tagSet);
      }
    }
  }

  public class ApplicationLinkSettingsTests
  {
    [Fact]
    public void EditorAddsRenamesRemovesWritesAndReloads()
    {
      var repository = ModelsVault.Create();
      using (IApplicationLinkSetEditor editor = new AppLinkEditor(repository))
      {
        // With nothing stored, Load is false and Set is an empty list, not null.
        Assert.False(editor.Load(out _));
        Assert.Empty(editor.Set);
        editor.Set = new List<ApplicationLinkSet>
        {
          new ApplicationLinkSet("Maximo") { System = new AmSystemSettings("Maximo", "7.6"), DB = new DBSettings("Server=db;Database=mx", "secret") },
          new ApplicationLinkSet("Old") { System = new AmSystemSettings("SAP", "4") },
          new ApplicationLinkSet("Spare") { Connection = new ConnectionSettings(true, "http://localhost/mx", false, null) },
        };
        editor.Write(false);

        // Set hands back a list that is edited and assigned back; the second Write replaces the
        // stored links, so the renamed link keeps its place and the removed third one is gone on
        // reload.
        var links = editor.Set;
        links[1].Name = "SAP";
        links.RemoveAt(2);
        editor.Set = links;
        editor.Write(false);
      }
      // The stored XML joins the connection string and password into one DBConnectString by
      // appending ";Pwd=" and the password; Write also stamps a DateTime into LastChanged_DATE.
      Assert.Contains("<DBConnectString>Server=db;Database=mx;Pwd=secret</DBConnectString>", repository.Vault.GetProperty("psMaximoLinkSettings.SettingsXML_MEMO"));
      Assert.IsType<System.DateTime>(repository.LoadPropertyValue(repository.Environment, "psMaximoLinkSettings.LastChanged_DATE"));

      using (IApplicationLinkSetEditor editor = new AppLinkEditor(repository))
      {
        editor.Load(out _);
        Assert.False(editor.SetIsChanged);
        var links = editor.Set;
        Assert.Equal(new[] { "Maximo", "SAP" }, links.Select(l => l.Name));
        // Reloading splits DBConnectString again into the separate connection string and password
        // that were set.
        Assert.Equal(new[] { "Server=db;Database=mx", "secret" }, new[] { links[0].DB.ConnectionString, links[0].DB.Password });
        Assert.Equal("SAP", links[1].System.Name);
      }
    }

    /// <summary>
    /// Each case gives the stored string, the expected connection string and the expected password.
    /// "Server=a;Pwd=x;Db=b;Pwd=y" loses only the first Pwd, giving password "x". "Pwd=x" alone
    /// leaves a null connection string, and a string without Pwd gives a null password.
    /// </summary>
    [Theory]
    [InlineData("Server=a;Pwd=x;Db=b;Pwd=y", "Server=a;Db=b;Pwd=y", "x")]
    [InlineData("Pwd=x", null, "x")]
    [InlineData("Server=a", "Server=a", null)]
    public void LoaderSplitsTheFirstPasswordOutOfTheConnectString(string stored, string connectionString, string password)
    {
      var repository = ModelsVault.Create(v => v.SetProperty("psMaximoLinkSettings.SettingsXML_MEMO",
        "<AMMMaximoLink><Maximo><DBConnectString>" + stored + "</DBConnectString></Maximo></AMMMaximoLink>"));
      using (ISetLoader<List<ApplicationLinkSet>> loader = new AppLinkLoader(repository))
      {
        // Single also asserts that exactly one link element was read from the XML.
        var db = loader.Load(false).Single().DB;
        Assert.Equal(new[] { connectionString, password }, new[] { db.ConnectionString, db.Password });
      }
    }
  }
}
