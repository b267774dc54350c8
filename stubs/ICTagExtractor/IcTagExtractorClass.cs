// Stand-in for the CAD tag extractor (not the real product). The extractor claims its licence when
// it opens a drawing; the stand-in's licence is always refused, so no drawing is ever opened and
// no tags are read.
using System.IO;

namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public class IcTagExtractorClass : IcTagExtractor
  {
    public ictResultCode Open(string path)
    {
      return File.Exists(path) ? ictResultCode.ictResult_InvalidLicense : ictResultCode.ictResult_CannotOpenFile;
    }

    public IIcTagCollection get_TagCollection(ref ictResultCode resultCode)
    {
      resultCode = ictResultCode.ictResult_FileNotOpened;
      return new NoTags();
    }

    public ictResultCode CreateHotSpotList()
    {
      return ictResultCode.ictResult_FileNotOpened;
    }

    class NoTags : IIcTagCollection
    {
      public int LowBound => 1;
      public int Count => 0;
      public IIcTag this[int index] => throw new System.IndexOutOfRangeException();
    }
  }
}
