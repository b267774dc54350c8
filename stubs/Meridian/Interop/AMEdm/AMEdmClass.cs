// Stand-in for the host's COM interop (not the real product): the class of a place UI extensions are attached to
// (an object class, a document type or a folder type) in one stand-in vault.
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public partial class AMEdmClass : IAMClass, IAMTableViewCollection
  {
    readonly Vault vault;
    readonly string kind;
    readonly string target;

    internal AMEdmClass(Vault vault, string kind, string target)
    {
      this.vault = vault;
      this.kind = kind;
      this.target = target;
    }

    public IAMTableViewCollection UIExtensions => this;

    public void Remove(ref object key)
    {
      UIExtensionAttachment.Remove(vault, (string)key, kind, target);
    }
  }
}
