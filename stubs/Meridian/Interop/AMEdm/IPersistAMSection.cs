// Stand-in for the host's COM interop (not the real product): an object that keeps its section (the data store it is in).
using FenveTor.InnoCielo.Interop.AMOm;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IPersistAMSection
  {
    IAMSection AMSection { get; }
  }
}
