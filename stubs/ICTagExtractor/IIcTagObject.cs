// Stand-in for the CAD tag extractor (not the real product): a tagged object of a drawing, its named
// properties (its attributes), its tag that can be written back, and a zoom to it in the CAD program.
namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public interface IIcTagObject
  {
    string Tag { get; set; }
    string TagType { get; }
    bool CanModifyDrawing { get; }
    string CoordinateX { get; }
    string CoordinateY { get; }
    bool get_IsPropertyExist(string Name);
    object GetPropertyValue(string Name);
    void SetPropertyValue(string Name, object value);
    void Zoom();
  }
}
