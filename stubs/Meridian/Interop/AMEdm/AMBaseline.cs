// Stand-in for the host's COM object model (not the real product): a baseline (the stand-in makes none).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMBaseline
  {
    string DisplayName { set; }
    string Comments { set; }
  }
}
