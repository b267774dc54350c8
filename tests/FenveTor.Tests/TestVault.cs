/*
 * Builds a small vault in memory with one user, folder F1 and drawing D1 inside it, and lets the
 * caller add to it. It then saves the vault as XML in a temporary subfolder and opens a repository
 * over that file.
 */
using System.IO;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.Tests
{
  /// <summary>Makes small vaults through the host stand-in, each in a file of its own.</summary>
  static class TestVault
  {
    public static BCRepository Create(System.Action<Vault> fill = null)
    {
      var vault = new Vault { Name = "Test" };
      vault.Users.Add(new VaultUser { Name = "admin", FullName = "Administrator" });
      vault.Folders.Add(new VaultObject { Id = "F1", Name = "Plant" });
      vault.Documents.Add(new VaultObject { Id = "D1", Name = "P-101.dwg", Parent = "F1", Type = "Drawing" });
      fill?.Invoke(vault);
      // The random file name keeps the vaults made by different calls in separate files.
      var file = Path.Combine(Path.GetTempPath(), "FenveTor.Tests", Path.GetRandomFileName() + ".xml");
      Directory.CreateDirectory(Path.GetDirectoryName(file));
      vault.Save(file);
      return BCRepository.Open(file);
    }
  }
}
