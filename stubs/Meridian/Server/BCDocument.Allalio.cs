// Stand-in for the host API (not the real product): what a document carries for multi-site work — its lock,
// global ID, type, workflow, property collections, attributes and references.
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument
  {
    /// <summary>The document's lock (a user, a workspace or "$ALLALIO\share"); empty when unlocked. The server keeps a new lock at once.</summary>
    public string LockID
    {
      get { return Data.GetProperty("AMDocumentPropertySet._DOCLOCKID") ?? ""; }
      set
      {
        Data.SetProperty("AMDocumentPropertySet._DOCLOCKID", string.IsNullOrEmpty(value) ? null : value);
        if (Repository.Vault.FilePath != null)
        {
          Repository.Vault.Save();
        }
      }
    }

    public string GlobalID => PropertyValues.GlobalID(Repository.Vault, Data);

    public DateTime Modified
    {
      get { return (DateTime?)PropertyValues.Get(Repository.Vault, Data, "AMFSObjectPropertySet._MODIFIED") ?? DateTime.MinValue; }
    }

    public BCExtendable Extendable => new BCExtendable(Data);

    /// <summary>The values of a property set, to change and write back with SaveProperties.</summary>
    public BCPropertyCollection LoadProperties(string propertySet)
    {
      var set = Repository.Vault.PropertySets.FirstOrDefault(s => string.Equals(s.Name, propertySet, StringComparison.OrdinalIgnoreCase))
        ?? throw new ArgumentException("Property set not found: " + propertySet);
      return new BCPropertyCollection(set.PropertyDefs.Select(d => new BCPropertyValue(d.Name, PropertyValues.Get(Repository.Vault, Data, set.Name + "." + d.Name))), set.Name);
    }

    public void SaveProperties(BCPropertyCollection properties)
    {
      foreach (var p in properties)
      {
        PropertyValues.Set(Repository.Vault, Data, properties.SetName + "." + p.Name, p.Value);
      }
    }

    /// <summary>The references of the type that go out from this version of the document.</summary>
    public BCCollection<BCDocRef> OutgoingDocRefs(BCDocRefType type) => OutgoingDocRefs(type, false);

    public BCReadOnlyCollection<BCDocument> GetReferencedDocuments(BCDocRefType type, bool incoming, bool recursive)
    {
      var ids = Repository.Vault.References.Where(r => r.Type == type.ID && (incoming ? r.Destination == ID : r.Source == ID))
        .Select(r => incoming ? r.Source : r.Destination);
      return new BCReadOnlyCollection<BCDocument>(ids.Select(Repository.GetDocument).Where(d => d != null).ToList(), d => new object[] { d.ID });
    }
  }

  public partial class BCVersionable
  {
    public int VersionCount => document.Data.Version;

    public BCWorkPackage CurrentWorkPackage => null;

    public DateTime EffectivityStart => document.Modified;
  }

  /// <summary>Attributes kept on the object beside its properties.</summary>
  public partial class BCExtendable
  {
    readonly VaultObject data;

    internal BCExtendable(VaultObject data)
    {
      this.data = data;
    }

    public object GetAttribute(string name)
    {
      var text = data.GetProperty("@" + name.ToUpperInvariant());
      return text == null ? null : (object)DateTime.Parse(text, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.RoundtripKind);
    }

    public void SetAttribute(PropertyLocationKind location, PropertyEffectivityKind effectivity, string name, object value)
    {
      var upper = name.ToUpperInvariant();
      if (upper.StartsWith("AMFSOBJECTPROPERTYSET."))
      {
        data.SetProperty("AMFSObjectPropertySet." + name.Substring("AMFSOBJECTPROPERTYSET.".Length).ToUpperInvariant(), value?.ToString());
        return;
      }
      data.SetProperty("@" + upper, value is DateTime d ? d.ToString("o") : value?.ToString());
    }
  }

  public partial class BCPropertyValue
  {
    public BCPropertyValue(string name, object value)
    {
      Name = name;
      Value = value;
    }

    public string Name { get; private set; }
    public object Value { get; set; }
  }

  /// <summary>The values of one property set, by property name.</summary>
  public partial class BCPropertyCollection : BCCollection<BCPropertyValue>
  {
    public BCPropertyCollection(IEnumerable<BCPropertyValue> values, string setName) : base(values.ToList(), v => v.Name)
    {
      SetName = setName;
    }

    internal string SetName { get; private set; }
  }
}
