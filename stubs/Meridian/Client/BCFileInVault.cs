// Stand-in for the host API (not the real product): copies a file kept in the vault to a local
// file and hands back its path.
using System;
using System.IO;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCFileInVault : IDisposable
  {
    readonly Server.BCRepository repository;
    string localCopy;

    public BCFileInVault(Server.BCRepository repository)
    {
      this.repository = repository;
    }

    /// <summary>The local path of the file's copy; a file the vault lacks gives a path where no file is.</summary>
    public string ReadFromVault(string fileName)
    {
      localCopy = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "MeridianVaultFiles", Guid.NewGuid().ToString("N"), fileName);
      var file = repository?.Vault.Files.Find(f => string.Equals(f.Name, fileName, StringComparison.OrdinalIgnoreCase));
      if (file != null)
      {
        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(localCopy));
        File.WriteAllText(localCopy, file.Content ?? string.Empty);
      }
      return localCopy;
    }

    public void Dispose()
    {
      if (localCopy != null && File.Exists(localCopy))
      {
        Directory.Delete(System.IO.Path.GetDirectoryName(localCopy), true);
      }
    }
  }
}
