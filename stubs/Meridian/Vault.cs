// Stand-in for the host's vault server (not the real product): the whole vault kept in memory and
// loaded from / saved to one XML file. The host API classes in Server/ and Client/ read and write it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian
{
  [XmlRoot("Vault")]
  public partial class Vault
  {
    [XmlAttribute] public string Name = "Vault";
    /// <summary>The account the stand-in runs as.</summary>
    [XmlAttribute] public string User = "admin";
    [XmlAttribute] public int NextId = 1;

    [XmlElement("User")] public List<VaultUser> Users = new List<VaultUser>();
    [XmlElement("DocumentType")] public List<VaultType> DocumentTypes = new List<VaultType>();
    [XmlElement("FolderType")] public List<VaultType> FolderTypes = new List<VaultType>();
    [XmlElement("RefType")] public List<VaultType> RefTypes = new List<VaultType>();
    [XmlElement("PropertySet")] public List<VaultPropertySet> PropertySets = new List<VaultPropertySet>();
    [XmlElement("Folder")] public List<VaultObject> Folders = new List<VaultObject>();
    [XmlElement("Document")] public List<VaultObject> Documents = new List<VaultObject>();
    [XmlElement("Reference")] public List<VaultReference> References = new List<VaultReference>();
    [XmlElement("VaultProperty")] public List<VaultProperty> Properties = new List<VaultProperty>();
    [XmlElement("File")] public List<VaultFile> Files = new List<VaultFile>();
    [XmlElement("AuditRecord")] public List<VaultAuditRecord> AuditTrail = new List<VaultAuditRecord>();

    [XmlIgnore] public string FilePath;

    static readonly XmlSerializer serializer = new XmlSerializer(typeof(Vault));

    public static Vault Load(string path)
    {
      var text = File.ReadAllText(path);
      var vault = (Vault)serializer.Deserialize(new StringReader(text));
      vault.FilePath = Path.GetFullPath(path);
      vault.KeepTables(vault, text);
      return vault;
    }

    /// <summary>Writes the vault to its file (or another); the vault tables take in first what other programs
    /// wrote to the same file (MergeTables).</summary>
    public void Save(string path = null)
    {
      var target = Path.GetFullPath(path ?? FilePath);
      if (target == FilePath)
      {
        MergeTables();
      }
      FilePath = target;
      using (var stream = File.Create(FilePath))
      {
        serializer.Serialize(stream, this);
      }
      KeepTables(this, File.ReadAllText(FilePath));
    }

    /// <summary>The folder that holds the vault files a data store name is looked up in: the setting
    /// MERIDIAN_VAULT_DIR, else the current folder. The server name given with it is this machine.</summary>
    public static string Locate(string dataStoreName)
    {
      var dir = Environment.GetEnvironmentVariable("MERIDIAN_VAULT_DIR");
      var file = Path.Combine(string.IsNullOrEmpty(dir) ? Directory.GetCurrentDirectory() : dir, dataStoreName);
      return file.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) ? file : file + ".xml";
    }

    public string NewId(string prefix)
    {
      return prefix + (NextId++).ToString("D6");
    }

    public VaultObject FindObject(string id)
    {
      return Documents.FirstOrDefault(d => d.Id == id) ?? Folders.FirstOrDefault(f => f.Id == id);
    }

    public VaultUser CurrentUser
    {
      get { return Users.FirstOrDefault(u => string.Equals(u.Name, User, StringComparison.OrdinalIgnoreCase)); }
    }

    public string GetProperty(string name)
    {
      return Properties.FirstOrDefault(p => p.Name == name)?.Value;
    }

    public void SetProperty(string name, string value)
    {
      Properties.RemoveAll(p => p.Name == name);
      if (value != null)
      {
        Properties.Add(new VaultProperty { Name = name, Value = value });
      }
    }
  }

  public partial class VaultUser
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string FullName;
    [XmlElement("Privilege")] public List<string> Privileges = new List<string>();
  }

  public partial class VaultType
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DisplayName;
  }

  public partial class VaultPropertySet
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DisplayName;
    [XmlElement("PropertyDef")] public List<VaultPropertyDef> PropertyDefs = new List<VaultPropertyDef>();
  }

  public partial class VaultPropertyDef
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string DisplayName;
    [XmlAttribute] public string Type = "Text";
  }

  /// <summary>A folder or a document. Path is built from the parent chain.</summary>
  public partial class VaultObject
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Name;
    [XmlAttribute] public string Parent;
    [XmlAttribute] public string Type;
    [XmlAttribute] public int Version = 1;
    [XmlElement("Property")] public List<VaultProperty> Properties = new List<VaultProperty>();

    public string GetProperty(string name)
    {
      return Properties.FirstOrDefault(p => p.Name == name)?.Value;
    }

    public void SetProperty(string name, string value)
    {
      Properties.RemoveAll(p => p.Name == name);
      if (value != null)
      {
        Properties.Add(new VaultProperty { Name = name, Value = value });
      }
    }
  }

  public partial class VaultReference
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Type;
    [XmlAttribute] public string Source;
    [XmlAttribute] public string Destination;
  }

  public class VaultProperty
  {
    [XmlAttribute] public string Name;
    [XmlText] public string Value;
  }

  /// <summary>A file kept in the vault's configuration area (AmApp.INI and the like), as text.</summary>
  public class VaultFile
  {
    [XmlAttribute] public string Name;
    [XmlText] public string Content;
  }

  public class VaultAuditRecord
  {
    [XmlAttribute] public DateTime Time;
    [XmlAttribute] public string User;
    [XmlAttribute] public string Action;
    [XmlAttribute] public string ObjectId;
    [XmlAttribute] public string ObjectName;
    [XmlAttribute] public string ObjectPath;
    [XmlAttribute] public int ObjectVersion;
    [XmlAttribute] public string Arg1;
    [XmlAttribute] public string Arg2;
    [XmlAttribute] public string Arg3;
  }
}
