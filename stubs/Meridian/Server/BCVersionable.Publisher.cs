// Stand-in for the host API (not the real product): a document's version ID, the work area it is in,
// and its versions. The stand-in vault keeps the current version of a document only.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCVersionable
  {
    public string VersionID => document.ID + ";" + document.Data.Version;

    public string WorkPackageName => document.Data.WorkArea;

    public BCVersions Versions => new BCVersions(document);
  }
}
