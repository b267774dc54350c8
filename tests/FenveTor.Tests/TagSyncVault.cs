using System.IO;
using System.Linq;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.Tests
{
  /// <summary>The models vault made ready for tag synchronisation of the drawing D1 (\Plant\P-101.dwg):
  /// tag types (object indication Tags.TagType) on the tags, the script functions the dialog loads, the settings
  /// written, saved to its file; and the drawing's local copy in the vault's local workspace.</summary>
  static class TagSyncVault
  {
    public static BCRepository Create(System.Action<Vault> fill = null, EnvironmentSet settings = null)
    {
      var repository = ModelsVault.Create(v =>
      {
        v.Documents.Single(d => d.Id == "T1").SetProperty("Tags.TagType", "Pump");
        v.Documents.Single(d => d.Id == "T2").SetProperty("Tags.TagType", "Valve");
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMGetCustomColumnHeaders", Value = "=Array()" });
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMPropertiesToBeRequested", Value = "=Array()" });
        v.ScriptFunctions.Add(new VaultScriptFunction { Name = "AMMGetCustomColumnValues", Value = "=Array()" });
        fill?.Invoke(v);
      });
      using (IEnvironmentSetEditor editor = new AssetManagement.Settings.Environment.Implementation.LegacySetEditor(repository))
      {
        editor.Set = settings ?? ModelsVault.Settings();
        editor.Write(false);
      }
      repository.Commit();
      return repository;
    }

    /// <summary>Writes the drawing file (object lines of the stand-in's format) as the local copy of the document.</summary>
    public static string Drawing(BCRepository repository, string documentId, params string[] objects)
    {
      var path = LocalWorkspace.LocalCopy(repository.GetDocument(documentId));
      Directory.CreateDirectory(Path.GetDirectoryName(path));
      File.WriteAllLines(path, objects);
      return path;
    }

    /// <summary>The vault as its file holds it now.</summary>
    public static Vault Saved(BCRepository repository)
    {
      return Vault.Load(repository.Vault.FilePath);
    }
  }
}
