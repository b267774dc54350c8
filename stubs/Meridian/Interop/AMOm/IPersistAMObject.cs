// Stand-in for the host's COM object model (not the real product): an object of the vault that the host
// keeps (document, folder), as extension pages receive it.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IPersistAMObject
  {
    string ID { get; }
  }
}
