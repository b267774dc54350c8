// Stand-in for the host API (not the real product): a UI extension registered in the vault.
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCComRef : BCObject
  {
    internal readonly VaultUIExtension Data;

    public BCComRef(BCRepository repository, VaultUIExtension data) : base(repository)
    {
      Data = data;
    }

    public string ID => Data.Id;
    public string Name => Data.Name;
    public string CLSID { get { return Data.Clsid; } set { Data.Clsid = value; } }
    public string TypeID { get { return Data.TypeID; } set { Data.TypeID = value; } }
    public string FileVersion { get { return Data.FileVersion; } set { Data.FileVersion = value; } }
    public ComRefFlags Flags { get { return (ComRefFlags)Data.Flags; } set { Data.Flags = (int)value; } }

    /// <summary>The classes the extension is attached to.</summary>
    public IEnumerable<BCClass> OwningClasses =>
      Data.AttachedTo.Where(a => a.Kind == UIExtensionAttachment.Class).Select(a => new BCClass(Repository, a.Target)).ToList();

    internal void Attach(string kind, string target)
    {
      if (!Data.AttachedTo.Any(a => a.Kind == kind && string.Equals(a.Target, target, StringComparison.OrdinalIgnoreCase)))
      {
        Data.AttachedTo.Add(new VaultAttachment { Kind = kind, Target = target });
      }
    }

    internal void Detach(string kind, string target)
    {
      UIExtensionAttachment.Remove(Repository.Vault, Name, kind, target);
    }
  }
}
