// Stand-in for the host's COM object model (not the real product): the vault's environment: types and property sets.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMEDMEnvironment
  {
    AMTableViewROCollection AllDocumentProperties { get; }
    AMTableViewCollection DocRefTypes { get; }
    AMTableViewCollection DocumentTypes { get; }
    AMTableViewCollection PropertySets { get; }
    AMDocRefType NewDocRefType(string name);
    AMDocumentType NewDocumentType(string name);
    AMPropertySet NewPropertySet(string name);
  }
}
