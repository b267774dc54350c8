// Stand-in for the host API (not the real product): the classes of vault objects an extension is added to.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum ObjectKind
  {
    RepositoryObject = 0,
    Fs = 1,
    Documents = 2,
    bcFSDocument = Documents,
    Folders = 3,
  }
}
