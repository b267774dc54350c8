// Stand-in for the host's COM object model (not the real product): an open vault. The data store names the
// stand-in's vault file on this machine (Vault.Locate: the setting MERIDIAN_VAULT_DIR, else the current folder),
// the vault name must be the vault's own name. Changes stay in memory until a commit saves the file; a revoke
// reloads it.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public partial class AMDocumentRepositoryClass : AMDocumentRepository, IAMDocumentRepository11
  {
    /// <summary>The host's error for an object or name that does not exist.</summary>
    internal const int NotFound = unchecked((int)0x80041002);

    public AMDocumentRepositoryClass() { }

    /// <summary>The repository of a vault that is open already, as a section's host.</summary>
    public AMDocumentRepositoryClass(Vault vault)
    {
      Vault = vault;
    }

    internal Vault Vault { get; private set; }
    internal string WorkAreaId { get; private set; }

    internal Vault Opened
    {
      get { return Vault ?? throw new COMException("The repository is not open.", NotFound); }
    }

    public void OpenRepository(string dataStore, string vault, ref object cookie, object user, bool check, object password, TRANSACTIONMODE mode, object reserved)
    {
      var file = Meridian.Vault.Locate(dataStore);
      if (!System.IO.File.Exists(file))
      {
        throw new COMException("No data store " + dataStore + " on this machine.", NotFound);
      }
      var opened = Meridian.Vault.Load(file);
      if (!string.Equals(opened.Name, vault, StringComparison.OrdinalIgnoreCase))
      {
        throw new COMException("No vault " + vault + " in data store " + dataStore + ".", NotFound);
      }
      Vault = opened;
      WorkAreaId = null;
    }

    public void OpenRepositoryEx(string dataStore, string vault, ref object cookie, ref object workPackageId, bool check, object user, TRANSACTIONMODE mode, object reserved)
    {
      OpenRepository(dataStore, vault, ref cookie, user, check, null, mode, reserved);
      WorkAreaId = Convert.ToString(workPackageId);
    }

    public void CloseRepository(bool commit)
    {
      if (commit)
      {
        Opened.Save();
      }
      Vault = null;
    }

    public void ReOpen(bool commit)
    {
      Vault = commit ? Save(Opened) : Meridian.Vault.Load(Opened.FilePath);
    }

    static Vault Save(Vault vault)
    {
      vault.Save();
      return vault;
    }

    /// <summary>The stand-in vault has no work isolation: no flag is set.</summary>
    public uint GetInfoFlags(uint flags)
    {
      return 0;
    }

    /// <summary>Looks a path like \Folder\Sub\Name up from the root, ignoring case.</summary>
    public string PathToID(string path)
    {
      IAMFolder folder = Root;
      IAMFSObject found = folder;
      foreach (var name in (path ?? "").Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries))
      {
        if (folder == null)
        {
          throw new COMException("No object " + path + ".", NotFound);
        }
        found = (IAMFSObject)folder.get_FSObjectWithDisplayName(ENUMFOLDERFLAGS.EFF_DONT_SEARCH_SUBFOLDERS, name);
        folder = found as IAMFolder;
      }
      return found is AMDocumentObject ? ((AMDocumentObject)found).ID : ((AMFolderObject)found).Id ?? AMFolderObject.RootId;
    }

    public string IDToPath(string id)
    {
      var obj = GetFSObject(id);
      var path = obj.IsFolder && ((AMFolderObject)obj).Id == null ? "" : "\\" + obj.DisplayName;
      for (var parent = obj.ParentFolder as AMFolderObject; parent != null && parent.Id != null; parent = (AMFolderObject)parent.ParentFolder)
      {
        path = "\\" + parent.DisplayName + path;
      }
      return path.Length == 0 ? "\\" : path;
    }

    public IAMFSObject GetFSObject(string id)
    {
      if (id == AMFolderObject.RootId)
      {
        return Root;
      }
      var doc = Opened.Documents.FirstOrDefault(d => d.Id == id);
      if (doc != null)
      {
        return new AMDocumentObject(this, doc);
      }
      var folder = Opened.Folders.FirstOrDefault(f => f.Id == id);
      if (folder != null)
      {
        return new AMFolderObject(this, folder);
      }
      throw new COMException("No object with ID " + id + ".", NotFound);
    }

    public IAMFolder Root
    {
      get { return new AMFolderObject(this, null); }
    }

    public AMEDMEnvironment Environment
    {
      get { return new AMEnvironmentObject(this); }
    }

    public AMTableViewROCollection SubWorkPackages
    {
      get { return new AMTableViewCollectionObject(Opened.WorkAreas.Select(w => AMTableViewCollectionObject.Entry(w.Name, w.Name, new AMWorkPackageObject(w)))); }
    }

    public string User
    {
      get { return Opened.User; }
    }

    public AMBaseline NewBaseline()
    {
      throw new NotSupportedException("The stand-in vault makes no baselines.");
    }

    public DAMServer AMServer
    {
      get { throw new NotSupportedException("The stand-in has no data-store management."); }
    }

    public bool RequireChangeThroughSubWP
    {
      get { throw new NotSupportedException("The stand-in vault has no such setting."); }
    }
  }
}
