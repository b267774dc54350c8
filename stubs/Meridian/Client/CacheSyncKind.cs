// Stand-in for the host client API (not the real product): how a document's local copy is brought
// up to date.
namespace FenveTor.InnoCielo.Meridian.Client
{
  public enum CacheSyncKind
  {
    csyncNoSync = 0,
    csyncSyncDocument = 1,
    cspGet = csyncSyncDocument,
  }
}
