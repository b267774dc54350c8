// Stand-in for the host API (not the real product): the global ID of a folder or document (kept as
// the property AMDocumentPropertySet._GlobalID, made on first use).
namespace FenveTor.InnoCielo.Meridian.Server
{
  public abstract partial class BCFSObject
  {
    public string GlobalID => PropertyValues.GlobalID(Repository.Vault, Data);
  }
}
