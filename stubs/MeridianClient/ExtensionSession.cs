// Stand-in for the host's client program (not the real product): what the client does with one
// extension over a stand-in vault: create it by class name as the host does by CLSID, register it,
// raise its events, hand out its pages and commands, and save the vault at the end.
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
      Composer = ((BCExtensionSink)Extension).Extension;
      Host = new ExtensionHost(Repository, owner);
      Composer.ExtensionHost = Host;
    }

    public BCRepository Repository { get; private set; }
    public ExtensionHost Host { get; private set; }
    /// <summary>The COM-visible extension object (the sink).</summary>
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
        .FirstOrDefault(t => (t.FullName == className || t.Name == className) && typeof(BCExtensionSink).IsAssignableFrom(t) && IsVisibleFromCom(t));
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
      // A plain sink: the host adds the entry itself and lets the sink raise ExtensionRegister.
      var metaStore = (IAMMetaStore2)((DAMSection)Section).MetaStore;
      var comRef = metaStore.StandardBehavior(Extension.GetType().Name);
      comRef.CLSID = Extension.GetType().GUID.ToString("B");
      ((_IAMRegisterExtension)Extension).RegisterExtension(Section, comRef);
    }

    public void Unregister()
    {
      (Extension as IAMRegisterBehavior2)?.UnregisterSystemBehaviors(Section);
    }

    public int Status()
    {
      return (Extension as IAMRegisterBehavior2)?.get_RegistrationStatusSystemBehaviors(Section) ?? 0;
    }

    /// <summary>The objects the user can pick: the vault itself, its folders and documents.</summary>
    public IEnumerable<object> Objects =>
      new object[] { Repository.Environment }
        .Concat(Repository.Vault.Folders.Select(f => new BCFolder(Repository, f)))
        .Concat(Repository.Vault.Documents.Select(d => new BCDocument(Repository, d)));

    /// <summary>Opens an object: the composer's DataInitialize, then its pages' DataInitialize and Shown.</summary>
    public void Open(object currentObject)
    {
      Close();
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
      Pages.ForEach(p => p.RaiseShown());
    }

    /// <summary>OK: every page's DataValidating, then, when none cancels, DataValidated.</summary>
    public bool Validate()
    {
      if (!Pages.All(p => p.RaiseDataValidating()))
      {
        return false;
      }
      Pages.ForEach(p => p.RaiseDataValidated());
      return true;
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
