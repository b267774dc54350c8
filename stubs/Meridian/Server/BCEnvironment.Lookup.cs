// Stand-in for the host API (not the real product): document and reference types by ID.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCEnvironment
  {
    /// <summary>The document type with the ID, null when there is none.</summary>
    public BCDocumentType GetDocumentType(string id)
    {
      return DocumentTypes.FirstOrDefault(t => t.ID == id);
    }

    /// <summary>The reference type with the ID, null when there is none.</summary>
    public BCDocRefType GetDocRefType(string id)
    {
      return DocRefTypes.FirstOrDefault(t => t.ID == id);
    }
  }
}
