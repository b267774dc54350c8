// Stand-in for the host's COM interop (not the real product): the vault's script metadata: its named values (NamedProperty[name]).
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Interop.AMAutoEx
{
  public interface IAEMetaData2
  {
    BCSNamedProperties NamedProperty { get; }
  }
}
