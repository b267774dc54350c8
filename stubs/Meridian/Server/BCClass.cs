// Stand-in for the host API (not the real product): an object class (ObjectKind) an extension is
// attached to.
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCClass : BCObject
  {
    readonly string kind;

    internal BCClass(BCRepository repository, string kind) : base(repository)
    {
      this.kind = kind;
    }

    public object UnderlyingObject => new AMEdmClass(Repository.Vault, UIExtensionAttachment.Class, kind);
  }
}
