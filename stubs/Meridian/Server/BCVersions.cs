// Stand-in for the host API (not the real product): the versions of a document by version ID; the
// stand-in vault keeps the current one only.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCVersions
  {
    readonly BCDocument document;

    internal BCVersions(BCDocument document)
    {
      this.document = document;
    }

    public BCDocument this[string versionId]
    {
      get
      {
        if (versionId != document.Versionable.VersionID)
        {
          throw new MeridianException("The document '" + document.ID + "' has no version '" + versionId + "'.");
        }
        return document;
      }
    }
  }
}
