// Stand-in for the CAD tag extractor (not the real product): the tagged objects of a drawing, from LowBound.
using System.Collections;

namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IIcAssetsCollection : IEnumerable
  {
    new IEnumerator GetEnumerator();
    bool CanModifyDrawing { get; }
    int Count { get; }
    int LowBound { get; }
    IIcTagObject this[int index] { get; }
  }
}
