// Stand-in for the host's COM user interface (not the real product): the host of an extension page, with the
// object the page shows.
namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public interface IAMExtensionHost
  {
    object CurrentObject { get; }
  }
}
