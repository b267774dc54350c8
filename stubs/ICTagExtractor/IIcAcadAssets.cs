// Stand-in for the CAD tag extractor (not the real product): an opened drawing's tagged objects and
// the update of its hotspots.
namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IIcAcadAssets
  {
    bool CanModifyDrawing { get; }
    IIcAssetsCollection get_AssetsCollection(ref ictResultCode ResCode);
    ictResultCode UpdateHotspots();
  }
}
