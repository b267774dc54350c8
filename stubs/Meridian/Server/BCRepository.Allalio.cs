// Stand-in for the host API (not the real product): what multi-site work asks of a repository — objects by ID,
// path or global ID, property values, transactions over the stand-in vault, users and the server clock.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    string snapshot;
    Dictionary<string, List<string>> tablesOnFile;

    /// <summary>A transaction of its own over the same vault (Commit keeps, Rollback drops its changes).</summary>
    public BCRepository NewTransaction() => Clone();

    public string DataStoreName => Vault.Name;

    /// <summary>The work package the repository is opened in; the stand-in opens the master, which is Nothing.</summary>
    public BCWorkPackage CurrentWorkPackage => null;

    public bool RequireChangeThroughSubWP => false;

    /// <summary>When True the host notices documents changed outside it; the stand-in keeps the flag.</summary>
    public bool DetectChangedDocuments { get; set; } = true;

    BCServer server;

    /// <summary>Drops the changes made since the transaction began.</summary>
    public void Rollback()
    {
      if (snapshot != null)
      {
        var old = (Vault)new XmlSerializer(typeof(Vault)).Deserialize(new StringReader(snapshot));
        foreach (var field in typeof(Vault).GetFields().Where(f => !f.IsInitOnly && !f.IsStatic && f.Name != nameof(Vault.FilePath)))
        {
          field.SetValue(Vault, field.GetValue(old));
        }
        Vault.TablesOnFile = tablesOnFile;
        snapshot = null;
      }
    }

    static string Snapshot(Vault vault)
    {
      var writer = new StringWriter();
      new XmlSerializer(typeof(Vault)).Serialize(writer, vault);
      return writer.ToString();
    }

    /// <summary>Opens the repository again, in the work package given (the stand-in has only the master).</summary>
    public void ReOpen(bool readOnly, bool keepTransaction, string workPackageId) { }

    VaultObject FindByPath(string path)
    {
      return Vault.Documents.Concat(Vault.Folders).FirstOrDefault(o => string.Equals(new BCFolder(this, o).Path, path.TrimEnd('\\'), StringComparison.OrdinalIgnoreCase));
    }

    public string PathToID(string path) => (FindByPath(path) ?? throw new MeridianException("Path not found: " + path)).Id;

    public string GetDocumentIDWithGlobalID(string globalId)
    {
      var doc = Vault.Documents.FirstOrDefault(d => d.GetProperty("AMDocumentPropertySet._GlobalID") == globalId);
      return doc?.Id ?? throw new MeridianException("Document not found: " + globalId, new COMException("Document not found.", -2147213106));
    }

    /// <summary>The work package the document is in; the master's ID is empty.</summary>
    public string GetWorkPackageIDFromDocumentID(string documentId) => "";

    public BCWorkPackage GetAnyWorkPackage(string id)
    {
      if (!string.IsNullOrEmpty(id))
      {
        throw new MeridianException("Work package not found: " + id);
      }
      return new BCWorkPackage(this, "", Vault.Name);
    }

    public string GetFullUserName(string name, bool withAccount)
    {
      var user = Vault.Users.FirstOrDefault(u => string.Equals(u.Name, name, StringComparison.OrdinalIgnoreCase));
      return user == null ? name : withAccount ? string.Format("{0} ({1})", user.FullName, user.Name) : user.FullName;
    }
  }

  /// <summary>The documents a search found.</summary>
  public partial class BCSearchResults : BCReadOnlyCollection<BCDocument>
  {
    public BCSearchResults(IEnumerable<BCDocument> items, Func<BCDocument, object[]> row) : base(items, row) { }
  }

  public partial class BCWorkList
  {
    readonly VaultUser user;

    internal BCWorkList(VaultUser user)
    {
      this.user = user;
    }

    public string EmailAddress => user?.Email ?? "";
  }

  /// <summary>The vault server: its user database and audit setting.</summary>
  public partial class BCServer
  {
    internal BCRepository Repository { get; set; }

    public BCUserDB UserDB => new BCUserDB(Repository?.Vault);

    /// <summary>True when the data store writes the audit trail (vault property EnableAudit).</summary>
    public bool EnableAudit(string dataStoreName) => string.Equals(Repository.Vault.GetProperty("EnableAudit"), "True", StringComparison.OrdinalIgnoreCase);
  }

  public partial class BCUserDB : IDisposable
  {
    readonly Vault vault;

    internal BCUserDB(Vault vault)
    {
      this.vault = vault;
    }

    public BCUsers Users => new BCUsers(vault);

    public void Dispose() { }
  }

  public partial class BCUsers
  {
    readonly Vault vault;

    internal BCUsers(Vault vault)
    {
      this.vault = vault;
    }

    public int IndexOf(string name) => vault.Users.FindIndex(u => string.Equals(u.Name, name, StringComparison.OrdinalIgnoreCase));

    public BCUser this[string name] => new BCUser(vault.Users[IndexOf(name)]);
  }

  public partial class BCUser
  {
    readonly VaultUser data;

    internal BCUser(VaultUser data)
    {
      this.data = data;
    }

    public string Name => data.Name;
    public string Email => data.Email ?? "";
  }
}
