// Stand-in for the host's COM interop (not the real product): the vault's script metadata: raises a page event in the vault's script and returns its answer.
namespace FenveTor.InnoCielo.Interop.AMAutoEx
{
  public interface IAEMetaData10 : IAEMetaData2
  {
    object FirePageEvent(string eventName, int flags, ref object arguments);
  }
}
