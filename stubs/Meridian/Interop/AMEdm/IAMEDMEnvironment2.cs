// Stand-in for the host's COM object model (not the real product): lookup lists of the environment (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMEDMEnvironment2
  {
    IAMLookupList GetLookupListWithName(string name);
  }
}
