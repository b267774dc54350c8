// Stand-in for the host client (not the real product): the local workspace, where the client keeps the
// local copies of a vault's documents. It sits beside the vault file: <vault file>.local\<folder path>\<name>
// (for a vault with no file: <temp>\MeridianLocal\<vault name>\...).
using System;
using System.IO;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public static class LocalWorkspace
  {
    public static string Root(Vault vault)
    {
      return vault.FilePath != null ? Path.ChangeExtension(vault.FilePath, ".local") : Path.Combine(Path.GetTempPath(), "MeridianLocal", vault.Name);
    }

    public static string LocalCopy(Server.BCFSObject fsObject)
    {
      return Path.Combine(new[] { Root(fsObject.Repository.Vault) }.Concat(fsObject.Path.Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries)).ToArray());
    }

    /// <summary>The vault file and vault path (\Folder\Name) of a local copy, or nulls when the file is in no workspace.</summary>
    public static Tuple<string, string> Find(string localPath)
    {
      var full = Path.GetFullPath(localPath);
      for (var dir = Path.GetDirectoryName(full); dir != null; dir = Path.GetDirectoryName(dir))
      {
        var vaultFile = Path.ChangeExtension(dir, ".xml");
        if (dir.EndsWith(".local", StringComparison.OrdinalIgnoreCase) && File.Exists(vaultFile))
        {
          return Tuple.Create(vaultFile, full.Substring(dir.Length).Replace(Path.DirectorySeparatorChar, '\\'));
        }
      }
      return Tuple.Create<string, string>(null, null);
    }
  }
}
