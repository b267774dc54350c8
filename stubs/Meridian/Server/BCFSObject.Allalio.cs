// Stand-in for the host API (not the real product): documents and folders are the host's persistent
// objects (IPersistAMObject) to its COM side.
using FenveTor.InnoCielo.Interop.AMOm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public abstract partial class BCFSObject : IPersistAMObject
  {
  }
}
