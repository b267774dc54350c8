// Stand-in for the host API (not the real product): a document as its own COM object (IAMDocument,
// IAMVersionable) and the name of its type.
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument : IAMDocument, IAMVersionable
  {
    public string DocumentTypeName => DocumentType.Name;

    object IAMDocument.Repository => Repository.UnderlyingObject;

    string IAMVersionable.VersionID => Versionable.VersionID;

    int IAMVersionable.VersionNr => Versionable.VersionNr;
  }
}
