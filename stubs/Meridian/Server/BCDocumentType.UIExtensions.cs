// Stand-in for the host API (not the real product): the document type's own object, which the
// extension helpers reach by reflection.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocumentType
  {
    internal Interop.AMEdm.IAMDocumentType6 TheDocumentType => new Interop.AMEdm.AMEdmType(Repository.Vault, Interop.AMEdm.AMEdmType.DocumentType, ID);
  }
}
