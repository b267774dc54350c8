// Stand-in for the host's COM object model (not the real product): one property value of a document.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMProperty
  {
    string Name { get; }
    object Value { get; set; }
  }
}
