// Stand-in for the host's COM object model (not the real product): types of property values.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public enum AMPROPERTYTYPES { AMPROPERTYTYPE_STR, AMPROPERTYTYPE_STRMLARRAY, AMPROPERTYTYPE_HYPERLINK }
}
