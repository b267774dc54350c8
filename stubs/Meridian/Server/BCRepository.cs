// Stand-in for the host API (not the real product): a repository is one open stand-in vault.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository : IDisposable
  {
    /// <summary>The stand-in's store; the stand-in client and the tests make their data through it.</summary>
    public Vault Vault { get; private set; }

    public BCRepository(Vault vault)
    {
      Vault = vault ?? throw new ArgumentNullException(nameof(vault));
    }

    /// <summary>Opens the vault file named by the data store on the server, which is this machine.</summary>
    public BCRepository(string dataStoreName, string serverName) : this(Vault.Load(Vault.Locate(dataStoreName)))
    {
    }

    public static BCRepository Open(string vaultFile)
    {
      return new BCRepository(Vault.Load(vaultFile));
    }

    public string Name => Vault.Name;

    public string Path()
    {
      return Vault.FilePath;
    }

    public BCAuditTrailer AuditTrail => new BCAuditTrailer(this);

    public BCDocument GetDocument(string id)
    {
      var obj = Vault.Documents.Find(d => d.Id == id);
      return obj == null ? null : new BCDocument(this, obj);
    }

    /// <summary>Writes the vault back to its file.</summary>
    public void Save()
    {
      Vault.Save();
    }

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }
}
