// Stand-in for the host's COM object model (not the real product): a property set of the environment.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMPropertySet
  {
    AMTableViewCollection PropertyDefs { get; }
    AMPropertyDef GetPropertyDefWithName(string name);
    AMPropertyDef NewPropertyDef(string name, AMPROPERTYEFFECTIVITYTYPES effectivity);
  }
}
