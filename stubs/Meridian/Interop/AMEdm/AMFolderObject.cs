// Stand-in for the host's COM object model (not the real product): a folder of the stand-in vault; the root
// folder is the vault itself (no folder record, children have no parent).
using System;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  class AMFolderObject : IAMFolder
  {
    internal const string RootId = "ROOT";

    internal readonly AMDocumentRepositoryClass Repository;
    readonly VaultObject data;

    internal AMFolderObject(AMDocumentRepositoryClass repository, VaultObject data)
    {
      Repository = repository;
      this.data = data;
    }

    /// <summary>The folder's ID; null for the root.</summary>
    internal string Id
    {
      get { return data?.Id; }
    }

    Vault Vault
    {
      get { return Repository.Opened; }
    }

    public string DisplayName
    {
      get { return data == null ? "\\" : data.Name; }
      set { data.Name = value; }
    }

    public bool IsFolder
    {
      get { return true; }
    }

    public IAMFolder ParentFolder
    {
      get { return data == null ? null : new AMFolderObject(Repository, Vault.Folders.FirstOrDefault(f => f.Id == data.Parent)); }
    }

    internal VaultObject Child(string name)
    {
      Func<VaultObject, bool> match = o => o.Parent == Id && string.Equals(o.Name, name, StringComparison.OrdinalIgnoreCase);
      return Vault.Folders.FirstOrDefault(match) ?? Vault.Documents.FirstOrDefault(match);
    }

    public bool HasChildWithDisplayName(string name)
    {
      return Child(name) != null;
    }

    public object get_FSObjectWithDisplayName(ENUMFOLDERFLAGS flags, string name)
    {
      var child = Child(name);
      if (child == null)
      {
        throw new COMException("No object " + name + " in " + DisplayName + ".", AMDocumentRepositoryClass.NotFound);
      }
      return Repository.GetFSObject(child.Id);
    }

    public IAMFolder NewFolder()
    {
      var folder = new VaultObject { Id = Vault.NewId("F"), Name = "New Folder", Parent = Id };
      Vault.Folders.Add(folder);
      return new AMFolderObject(Repository, folder);
    }

    /// <summary>A new document of the type (by name or display name), named "New Document".</summary>
    public AMDocument NewDocument(string docType)
    {
      var type = Vault.DocumentTypes.FirstOrDefault(t => string.Equals(t.Name, docType, StringComparison.OrdinalIgnoreCase))
                 ?? Vault.DocumentTypes.FirstOrDefault(t => string.Equals(t.DisplayName, docType, StringComparison.OrdinalIgnoreCase));
      if (type == null)
      {
        throw new COMException("No document type " + docType + ".", AMDocumentRepositoryClass.NotFound);
      }
      var doc = new VaultObject { Id = Vault.NewId("D"), Name = "New Document", Parent = Id, Type = type.Name };
      Vault.Documents.Add(doc);
      return new AMDocumentObject(Repository, doc);
    }

    public void DeleteFSObjectWithID(string id)
    {
      Vault.References.RemoveAll(r => r.Source == id || r.Destination == id);
      Vault.Documents.RemoveAll(d => d.Id == id && d.Parent == Id);
    }

    public object get_Elements(ENUMFOLDERFLAGS flags, object filter, int columns)
    {
      throw new NotSupportedException("The stand-in has no table views.");
    }
  }
}
