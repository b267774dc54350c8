// Stand-in for the CAD tag extractor (not the real product): the tags of a drawing, from LowBound.
using System.Collections;

namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IIcTagCollection : IEnumerable
  {
    int LowBound { get; }
    int Count { get; }
    IIcTag this[int index] { get; }
  }
}
