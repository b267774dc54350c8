// Stand-in for the host's COM object model (not the real product): effectivity of a property definition.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public enum AMPROPERTYEFFECTIVITYTYPES { AMPROPEFFECTIVITY_USER }
}
