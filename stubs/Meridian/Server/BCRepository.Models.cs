// Stand-in for the host API (not the real product): the repository's environment, objects, search,
// property values, privileges and modes, all over the stand-in vault.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    /// <summary>Properties every object has; their values come from the object itself.</summary>
    internal static readonly Dictionary<string, Func<VaultObject, object>> BuiltInProperties =
      new Dictionary<string, Func<VaultObject, object>>(StringComparer.OrdinalIgnoreCase)
      {
        { "CommonPropertySet.AMID", o => o.Id },
        { "CommonPropertySet.CLSID", o => o.Type },
        { "CommonPropertySet._INTERNALNAME", o => o.Name },
        { "CommonPropertySet._DISPLAYNAME", o => o.Name },
        { "AMVersionablePropertySet._VERSIONNUMBER", o => o.Version },
      };

    public BCEnvironment Environment => new BCEnvironment(this);

    /// <summary>Another connection to the same vault.</summary>
    public BCRepository Clone()
    {
      return new BCRepository(Vault) { Moment = Moment, snapshot = Snapshot(Vault), tablesOnFile = Vault.TablesOnFile };
    }

    /// <summary>The stand-in changes the vault at once; a commit writes it to its file.</summary>
    public void Commit()
    {
      snapshot = null;
      if (Vault.FilePath != null)
      {
        Vault.Save();
      }
    }

    public string User => Vault.User;

    /// <summary>The point in history the repository shows; null for the present.</summary>
    public DateTime? Moment { get; set; }

    public bool WorkIsolationMode => Vault.WorkIsolationMode;
    public bool DisableWorkAreas => Vault.DisableWorkAreas;
    public bool APWFEnabled => Vault.APWFEnabled;
    public DateTime ServerTime => DateTime.Now;

    public BCFolder Root => (BCFolder)GetFSObject(Vault.RootId);

    public BCFSObject GetFSObject(string id)
    {
      if (id == Vault.RootId || id == "\\")
      {
        return new BCFolder(this, new VaultObject { Id = Vault.RootId, Name = string.Empty });
      }
      var data = (id != null && id.StartsWith("\\") ? FindByPath(id) : Vault.FindObject(id))
        ?? throw new MeridianException("The object '" + id + "' does not exist.", new System.Runtime.InteropServices.COMException("Object not found.", -2147213106));
      return Vault.Folders.Contains(data) ? (data.IsProject ? new BCProject(this, data) : new BCFolder(this, data)) : (BCFSObject)new BCDocument(this, data);
    }

    /// <summary>Whether a folder or document has this path (\Folder\Name, case ignored; the root's is \).</summary>
    public bool FSObjectExists(string path)
    {
      while (path.Contains("\\\\"))
      {
        path = path.Replace("\\\\", "\\");
      }
      return path == "\\" || Vault.Folders.Concat(Vault.Documents).Any(o => string.Equals(new BCFolder(this, o).Path, path, StringComparison.OrdinalIgnoreCase));
    }

    /// <summary>Whether the user holds the privilege; the stand-in's privileges are vault-wide.</summary>
    public bool HasPrivilege(string user, string objectId, string privilege)
    {
      var account = Vault.Users.FirstOrDefault(u => string.Equals(u.Name, user, StringComparison.OrdinalIgnoreCase));
      return account != null && account.Privileges.Contains(privilege, StringComparer.OrdinalIgnoreCase);
    }

    public BCSearchQuery NewSearchQuery()
    {
      return new BCSearchQuery(this);
    }

    /// <summary>The documents that match the query. With a references query, only those referenced
    /// (in its direction, by its reference type) by a document that matches it. Each result row holds
    /// the object id, class, name and display name, then the requested properties.</summary>
    public BCReadOnlyCollection<BCDocument> ExecuteQuery(BCSearchQuery query, BCCollectionBase<BCPropertyDef> propertyDefs = null,
      SortKind sort = SortKind.skDefault, BCSearchQuery referencesQuery = null)
    {
      IEnumerable<VaultObject> found = Vault.Documents;
      if (referencesQuery != null && referencesQuery.IncludeReferenced != RefInclusionKind.None)
      {
        var incoming = referencesQuery.DocRefDirection == RefDirectionKind.Incoming;
        var bases = new HashSet<string>(Vault.Documents.Where(referencesQuery.Matches).Select(d => d.Id));
        var linked = new HashSet<string>(Vault.References
          .Where(r => referencesQuery.DocRefType == null || r.Type == referencesQuery.DocRefType.ID)
          .Where(r => bases.Contains(incoming ? r.Destination : r.Source))
          .Select(r => incoming ? r.Source : r.Destination));
        found = found.Where(d => linked.Contains(d.Id));
      }
      found = found.Where(query.Matches);
      if (sort == SortKind.sbByNameAsc)
      {
        found = found.OrderBy(d => d.Name, StringComparer.OrdinalIgnoreCase);
      }
      var columns = new[] { "CommonPropertySet.AMID", "CommonPropertySet.CLSID", "CommonPropertySet._INTERNALNAME", "CommonPropertySet._DISPLAYNAME" }.Concat(propertyDefs?.Select(p => p.FullName) ?? Enumerable.Empty<string>()).ToList();
      return new BCSearchResults(found.Select(d => new BCDocument(this, d)).ToList(),
        doc => columns.Select(name => PropertyValue(doc.Data, name)).ToArray());
    }

    public object[] GetDistinctValues(BCPropertyDef property)
    {
      return Vault.Documents.Select(d => PropertyValue(d, property.FullName)).Where(v => !(v is DBNull)).Distinct().ToArray();
    }

    /// <summary>A property's value: the object's own for built-in properties, else the stored text,
    /// DBNull when there is none. Environment (vault) values of text come as UTF-16 bytes.</summary>
    public object LoadPropertyValue(BCObject owner, string fullName, PropertyDefFlags flags = 0)
    {
      if (!(owner is BCEnvironment))
      {
        return PropertyValue(((BCFSObject)owner).Data, fullName);
      }
      var value = Vault.GetProperty(fullName);
      if (value == null)
      {
        return DBNull.Value;
      }
      var def = FindPropertyDef(fullName);
      return def != null && BCPropertyDef.KindOf(def) == PropertyValueKind.DateTime
        ? DateTime.Parse(value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        : (object)Encoding.Unicode.GetBytes(value);
    }

    /// <summary>Stores a value of a defined property on a document, folder or the environment.</summary>
    public void SavePropertyValue(BCObject owner, string fullName, object value, PropertyDefFlags flags = 0)
    {
      if (FindPropertyDef(fullName) == null)
      {
        throw new MeridianException("The property '" + fullName + "' is not defined.");
      }
      var text = value is DateTime time ? time.ToString("o", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
      if (owner is BCEnvironment)
      {
        Vault.SetProperty(fullName, text);
      }
      else
      {
        ((BCFSObject)owner).Data.SetProperty(fullName, text);
      }
    }

    internal object PropertyValue(VaultObject data, string fullName)
    {
      return BuiltInProperties.TryGetValue(fullName, out var builtIn) ? builtIn(data) : PropertyValues.Typed(FindPropertyDef(fullName), data.GetProperty(fullName)) ?? DBNull.Value;
    }

    /// <summary>The vault's property sets, after the built-in ones.</summary>
    internal IEnumerable<VaultPropertySet> PropertySets
    {
      get
      {
        return BuiltInProperties.Keys.GroupBy(name => name.Split('.')[0])
          .Select(set => new VaultPropertySet { Name = set.Key, PropertyDefs = set.Select(name => new VaultPropertyDef { Name = name.Split('.')[1] }).ToList() })
          .Concat(Vault.PropertySets);
      }
    }

    internal VaultPropertyDef FindPropertyDef(string fullName)
    {
      var parts = fullName.Split(new[] { '.' }, 2);
      return parts.Length < 2 ? null : PropertySets.Where(s => string.Equals(s.Name, parts[0], StringComparison.OrdinalIgnoreCase))
        .SelectMany(s => s.PropertyDefs).FirstOrDefault(d => string.Equals(d.Name, parts[1], StringComparison.OrdinalIgnoreCase));
    }

    internal BCPropertyDef NewPropertyDef(string fullName)
    {
      var parts = fullName.Split(new[] { '.' }, 2);
      var set = PropertySets.FirstOrDefault(s => string.Equals(s.Name, parts[0], StringComparison.OrdinalIgnoreCase));
      var def = FindPropertyDef(fullName);
      return def == null ? null : new BCPropertyDef(this, set, def);
    }
  }
}
