/*
 * Builds the vault and settings that the model tests share. Create starts from TestVault and gives
 * the first user EditTags and CreateTags. It also adds a guest user with no privileges, the
 * Drawing and Tag types, reference type TagRef as RT1, a Tags property set, and tags T1 and T2 in
 * folder F1. Settings refer to those same type, property and reference names, so a change to one
 * side must be matched on the other.
 */
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.Tests
{
  /// <summary>A vault with a drawing, tag documents and the types, properties and privileges the
  /// asset-management settings name, and those settings.</summary>
  static class ModelsVault
  {
    public static BCRepository Create(System.Action<Vault> fill = null)
    {
      return TestVault.Create(v =>
      {
        v.Users[0].Privileges.AddRange(new[] { "EditTags", "CreateTags" });
        v.Users.Add(new VaultUser { Name = "guest" });
        v.DocumentTypes.Add(new VaultType { Id = "DT1", Name = "Drawing" });
        v.DocumentTypes.Add(new VaultType { Id = "DT2", Name = "Tag" });
        v.RefTypes.Add(new VaultType { Id = "RT1", Name = "TagRef" });
        var tags = new VaultPropertySet { Name = "Tags" };
        foreach (var name in new[] { "TagId", "TagType", "Description", "Status" })
        {
          tags.PropertyDefs.Add(new VaultPropertyDef { Name = name });
        }
        v.PropertySets.Add(tags);
        v.Documents.Add(Tag("T1", "Pump.tag", "P-101"));
        v.Documents.Add(Tag("T2", "Valve.tag", "V-7"));
        // The callback runs after the defaults, so it can override them, as tests do with
        // privileges, work areas and workflow states.
        fill?.Invoke(v);
      });
    }

    /// <summary>
    /// A tag document in F1 whose Tags.TagId is set apart from its file name.
    /// </summary>
    static VaultObject Tag(string id, string name, string tagId)
    {
      var tag = new VaultObject { Id = id, Name = name, Parent = "F1", Type = "Tag" };
      tag.SetProperty("Tags.TagId", tagId);
      return tag;
    }

    /// <summary>Tags point to the documents they are used in (references incoming for a document).</summary>
    public static EnvironmentSet Settings(bool referenceIsIncoming = true)
    {
      // referenceIsIncoming goes into the ReferenceSet, and false gives the outgoing direction.
      // The TextSearchSet pattern matches IDs such as P-101: one capital letter, a dash, then
      // digits.
      return new EnvironmentSet(
        new TagSet((MeridianDocumentTypeId)"Tag", (MeridianPropertyId)"Tags.TagId", (MeridianPropertyId)"Tags.Description", null,
          (MeridianPropertyId)"Tags.TagType", true, true, null),
        new DocumentSet(null, (MeridianPropertyId)"Tags.TagId", (MeridianPropertyId)"Tags.Description", null, false, null),
        new ReferenceSet((MeridianReferenceTypeId)"TagRef", referenceIsIncoming, false),
        new OtherSet((MeridianPropertyId)"Tags.Status", null),
        new TextSearchSet(@"[A-Z]-\d+"));
    }
  }
}
