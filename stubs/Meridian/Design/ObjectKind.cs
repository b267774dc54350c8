// Stand-in for the host API (not the real product): the object classes an extension is attached to.
// Names the files spell differently are aliases of one value.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public enum ObjectKind
  {
    RootAMMetaStore = 1, AMPM = RootAMMetaStore,
    Document = 2, Documents = Document, bcFSDocument = Document,
    Folder = 3, FScabinet = Folder,
    CategoryConnectedDocument = 4,
    Project = 5,
    Management = 6,
    Application = 7,
    Fs = 8,
    RepositoryObject = 9,
    OK_SHORTCUT = 10,
    OK_TEMPLATE = 11,
  }
}
