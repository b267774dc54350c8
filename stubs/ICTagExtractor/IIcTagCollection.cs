// Stand-in for the CAD tag extractor (not the real product): the tags of a drawing, from LowBound.
namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IIcTagCollection
  {
    int LowBound { get; }
    int Count { get; }
    IIcTag this[int index] { get; }
  }
}
