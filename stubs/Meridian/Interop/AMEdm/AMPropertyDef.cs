// Stand-in for the host's COM object model (not the real product): a property definition.
using FenveTor.InnoCielo.Interop.AMOm;
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMPropertyDef
  {
    string Name { get; }
    AMPROPERTYTYPES Type { get; set; }
  }
}
