// Stand-in for the host's COM interop (not the real product): an object class.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMClass
  {
    /// <summary>The UI extensions attached to this class.</summary>
    IAMTableViewCollection UIExtensions { get; }
  }
}
