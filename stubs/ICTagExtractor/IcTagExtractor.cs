// Stand-in for the CAD tag extractor (not the real product): opens a drawing and reads its tags.
namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IcTagExtractor
  {
    ictResultCode Open(string path);
    IIcTagCollection get_TagCollection(ref ictResultCode resultCode);
    ictResultCode CreateHotSpotList();
  }
}
