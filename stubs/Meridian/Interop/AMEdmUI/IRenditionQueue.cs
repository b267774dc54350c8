// Stand-in for the host's COM interop (not the real product): a queue that renders a document the host hands it.
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IRenditionQueue
  {
    void UpdateRendition(object Document, object Services);
  }
}
