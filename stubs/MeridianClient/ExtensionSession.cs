// Stand-in for the host's client program (not the real product): what the client does with one
// extension over a stand-in vault: create it by class name as the host does by CLSID, register it,
// raise its events, hand out its pages and commands where it is attached (pages read-only until Edit),
// run the new-document wizard, and save the vault at the end.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;

namespace MeridianClient
{
  public class ExtensionSession : IDisposable
  {
    public ExtensionSession(string vaultFile, string extensionClassName, IWin32Window owner = null)
    {
      Repository = BCRepository.Open(vaultFile);
      Extension = Activator.CreateInstance(FindExtensionType(extensionClassName));
      Composer = (Extension as BCExtensionSink)?.Extension;
      Host = new ExtensionHost(Repository, owner);
      if (Composer != null) Composer.ExtensionHost = Host;
    }

    public BCRepository Repository { get; private set; }
    public ExtensionHost Host { get; private set; }
    /// <summary>The COM-visible extension object (the sink, or a registrar of other extensions such as AMMRegister).</summary>
    public object Extension { get; private set; }
    public BCExtension Composer { get; private set; }
    /// <summary>The pages shown for the current object (those whose visibility check passes).</summary>
    public List<BCExtensionPageControl> Pages { get; private set; } = new List<BCExtensionPageControl>();

    /// <summary>The COM-visible class of that name (full or short) in the loaded assemblies or the
    /// assemblies beside the client.</summary>
    public static Type FindExtensionType(string className)
    {
      foreach (var file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
      {
        try { Assembly.LoadFrom(file); } catch (BadImageFormatException) { }
      }
      var type = AppDomain.CurrentDomain.GetAssemblies()
        .SelectMany(a => { try { return a.GetTypes(); } catch (ReflectionTypeLoadException e) { return e.Types.Where(t => t != null).ToArray(); } })
        .FirstOrDefault(t => (t.FullName == className || t.Name == className) && (typeof(BCExtensionSink).IsAssignableFrom(t) || typeof(IAMRegisterBehavior2).IsAssignableFrom(t)) && IsVisibleFromCom(t));
      return type ?? throw new ArgumentException("No COM-visible extension class " + className);
    }

    /// <summary>Marshal.IsTypeVisibleFromCom, which Mono lacks: a public class whose ComVisible (its own, else
    /// its assembly's) is not false.</summary>
    static bool IsVisibleFromCom(Type t)
    {
      var visible = t.GetCustomAttribute<ComVisibleAttribute>(false) ?? t.Assembly.GetCustomAttribute<ComVisibleAttribute>();
      return t.IsPublic && (visible == null || visible.Value);
    }

    AMSection Section => new AMSectionClass(Repository.Vault);

    public void Register()
    {
      var registrar = Extension as IAMRegisterBehavior2;
      if (registrar != null)
      {
        registrar.RegisterSystemBehaviors(Section);
        return;
      }
      // A plain sink: the host adds the entry itself (once) and lets the sink raise ExtensionRegister.
      var metaStore = (IAMMetaStore2)((DAMSection)Section).MetaStore;
      AMComRef comRef;
      try { comRef = metaStore.GetUIExtensionWithName(Extension.GetType().Name); }
      catch (KeyNotFoundException) { comRef = metaStore.StandardBehavior(Extension.GetType().Name); }
      comRef.CLSID = Extension.GetType().GUID.ToString("B");
      ((_IAMRegisterExtension)Extension).RegisterExtension(Section, comRef);
    }

    /// <summary>A registrar unregisters itself; for a plain sink the host raises ExtensionUnregister and removes the
    /// entry with its attachments.</summary>
    public void Unregister()
    {
      var registrar = Extension as IAMRegisterBehavior2;
      BCComRef comRef;
      if (registrar != null)
      {
        registrar.UnregisterSystemBehaviors(Section);
      }
      else if (Repository.Environment.UIExtensionRefs.TryGetValue(Extension.GetType().Name, out comRef))
      {
        Composer?.RaiseExtensionUnregister(new ExtensionRegisterEventArgs { ExtensionRef = comRef, Environment = Repository.Environment });
        Repository.Environment.UIExtensionRefs.Remove(comRef.ID);
      }
    }

    /// <summary>2 when the vault holds a plain sink's entry, else 0 (a registrar answers for itself).</summary>
    public int Status()
    {
      BCComRef comRef;
      return (Extension as IAMRegisterBehavior2)?.get_RegistrationStatusSystemBehaviors(Section)
        ?? (Repository.Environment.UIExtensionRefs.TryGetValue(Extension.GetType().Name, out comRef) ? 2 : 0);
    }

    /// <summary>Whether the host shows the extension on the object, by its entry's attachments: on the vault when it
    /// extends the meta store (TypeID AMMetaStore) or is attached to its class; on a document or folder when attached
    /// to its type, or to its class (or Fs) when the object has no type or the entry names no type of its kind.</summary>
    public bool IsAttachedTo(object currentObject)
    {
      var entry = Repository.Vault.UIExtensions.FirstOrDefault(x => string.Equals(x.Name, Extension.GetType().Name, StringComparison.OrdinalIgnoreCase));
      if (entry == null)
      {
        return false;
      }
      Func<string, string, bool> has = (kind, target) => entry.AttachedTo.Any(a => a.Kind == kind && (target == null || string.Equals(a.Target, target, StringComparison.OrdinalIgnoreCase)));
      Func<ObjectKind, bool> hasClass = kind => has("Class", ((int)kind).ToString()) || has("Class", ((int)ObjectKind.Fs).ToString());
      var document = currentObject as BCDocument;
      var folder = currentObject as BCFolder;
      if (document != null)
      {
        return has("DocumentType", document.DocumentType.ID) || hasClass(ObjectKind.Document) && !has("DocumentType", null);
      }
      if (folder != null)
      {
        return folder.FolderType != null && has("FolderType", folder.FolderType.ID) || hasClass(ObjectKind.Folder) && (folder.FolderType == null || !has("FolderType", null));
      }
      return entry.TypeID == "AMMetaStore" || has("Class", ((int)ObjectKind.RootAMMetaStore).ToString());
    }

    /// <summary>The composer's commands on the object open now (none where the extension is not attached).</summary>
    public List<BCExtensionCommandItem> Commands => Host.CurrentObject == null ? new List<BCExtensionCommandItem>() : Composer.Commands;

    /// <summary>The objects the user can pick: the vault itself, its folders and documents.</summary>
    public IEnumerable<object> Objects =>
      new object[] { Repository.Environment }
        .Concat(Repository.Vault.Folders.Select(f => new BCFolder(Repository, f)))
        .Concat(Repository.Vault.Documents.Select(d => new BCDocument(Repository, d)));

    /// <summary>Opens an object the extension is attached to: the composer's DataInitialize, then its pages'
    /// DataInitialize, ReadOnly (the object is viewed) and Shown.</summary>
    public void Open(object currentObject)
    {
      Close();
      if (Composer == null || !IsAttachedTo(currentObject))
      {
        return; // a registrar of other extensions has no pages; the host loads an extension only where it is attached
      }
      Host.CurrentObject = currentObject;
      Composer.RaiseDataInitialize(new InitializeEventArgs { Host = Host });
      foreach (var page in Composer.Pages)
      {
        page.ExtensionHost = Host;
        if (page.RaiseVisibilityCheck())
        {
          Pages.Add(page);
        }
      }
      Pages.ForEach(p => p.RaiseDataInitialize());
      Pages.ForEach(p => p.ReadOnly = true);
      Pages.ForEach(p => p.RaiseShown());
    }

    /// <summary>Edit: the pages become editable.</summary>
    public void Edit()
    {
      Pages.ForEach(p => p.ReadOnly = false);
    }

    /// <summary>OK: every page's DataValidating, then, when none cancels, DataValidated, and the pages are read-only
    /// again. While the pages are read-only (no edit begun) OK does nothing.</summary>
    public bool Validate()
    {
      if (Pages.All(p => p.ReadOnly) || !Pages.All(p => p.RaiseDataValidating()))
      {
        return false;
      }
      Pages.ForEach(p => p.RaiseDataValidated());
      Pages.ForEach(p => p.ReadOnly = true);
      return true;
    }

    /// <summary>The new-document wizard: a document of the type named in the folder, with the properties the wizard
    /// asks (Cancel throws and leaves no document), which the client opens; then
    /// the composer's AfterWizard, with how the document came in (a new document, no link).</summary>
    public BCDocument NewDocument(BCFolder folder, string typeName, string name)
    {
      var document = folder.NewDocument(Repository.Environment.DocumentTypes[typeName]);
      try
      {
        new FenveTor.InnoCielo.Meridian.Client.BCObjectExtender(document, Host.Services, Host.Owner).RunNewWizard(name, folder, 0);
      }
      catch (FenveTor.InnoCielo.Meridian.MeridianException)
      {
        folder.DeleteFSObjectWithID(document.ID); // the wizard was cancelled: no new document
        throw;
      }
      Open(document);
      if (Host.CurrentObject != null)
      {
        Host.ImportType = FenveTor.InnoCielo.Meridian.Scripting.SImportFlags.Document;
        Host.ImportDetails = new BCImportDetails { Details = ImportDetailsFlags.None };
        Composer.RaiseEvent("AfterWizard", new CurrentObjectEventArgs { CurrentObject = document });
      }
      return document;
    }

    /// <summary>Closes the object: its pages' DataRelease, then the composer's.</summary>
    public void Close()
    {
      if (Host.CurrentObject == null)
      {
        return;
      }
      Pages.ForEach(p => p.RaiseDataRelease());
      Composer.RaiseDataRelease();
      Pages.ForEach(p => p.Dispose());
      Pages.Clear();
      Host.CurrentObject = null;
    }

    public void Dispose()
    {
      Close();
      Repository.Save();
    }
  }
}
