// Stand-in for the host's COM object model (not the real product): imports files and folders into the vault
// folder it is bound to. A folder becomes a vault folder (merged with one of the same name), a file a document
// of the type the import host (found among the services) names for it; a file with no known type is left out
// (category -1). A document of the same name in the folder gets a new version. The stand-in vault keeps no file
// contents. LastResult is [column, row]: external path, category, document ID, document name.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMFolderUIClass : IAMEdmUIPersist, IAMEdmUINew
  {
    AMFolderObject folder;
    AMServiceProviderClass services;

    public void Init(object target, object services)
    {
      folder = target as AMFolderObject;
      this.services = services as AMServiceProviderClass;
    }

    public void SetOptions(int options, int docsPerTransaction)
    {
    }

    public object LastResult { get; private set; }

    public void ImportFiles(int parentWindow, ref object selection, string reserved)
    {
      var host = services?.Services.Values.OfType<IAMImportHost>().FirstOrDefault();
      var rows = new List<object[]>();
      foreach (string path in (IEnumerable)selection)
      {
        Import(folder, path, host, rows);
      }
      var result = new object[4, rows.Count];
      for (int row = 0; row < rows.Count; row++)
      {
        for (int column = 0; column < 4; column++)
        {
          result[column, row] = rows[row][column];
        }
      }
      LastResult = result;
    }

    static void Import(AMFolderObject parent, string path, IAMImportHost host, List<object[]> rows)
    {
      var name = Path.GetFileName(path);
      var vault = parent.Repository.Opened;
      if (Directory.Exists(path))
      {
        var sub = parent.Child(name);
        if (sub == null || !vault.Folders.Contains(sub))
        {
          vault.Folders.Add(sub = new VaultObject { Id = vault.NewId("F"), Name = name, Parent = parent.Id });
        }
        foreach (var entry in Directory.GetFileSystemEntries(path).OrderBy(e => e, StringComparer.Ordinal))
        {
          Import(new AMFolderObject(parent.Repository, sub), entry, host, rows);
        }
        return;
      }
      var typeName = host == null ? null : host.DocTypeMapping(path);
      var type = vault.DocumentTypes.FirstOrDefault(t => string.Equals(t.Name, typeName, StringComparison.OrdinalIgnoreCase))
                 ?? vault.DocumentTypes.FirstOrDefault(t => string.Equals(t.DisplayName, typeName, StringComparison.OrdinalIgnoreCase));
      if (type == null)
      {
        rows.Add(new object[] { path, -1, "", name });
        return;
      }
      var doc = parent.Child(name);
      if (doc == null || !vault.Documents.Contains(doc))
      {
        vault.Documents.Add(doc = new VaultObject { Id = vault.NewId("D"), Name = name, Parent = parent.Id, Type = type.Name });
      }
      else
      {
        doc.Version++;
        doc.Type = type.Name;
      }
      rows.Add(new object[] { path, 0, doc.Id, name });
    }
  }
}
