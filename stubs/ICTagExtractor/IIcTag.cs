// Stand-in for the CAD tag extractor (not the real product): one tag of a drawing.
namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IIcTag
  {
    string Tag { get; }
    string TagType { get; }
  }
}
