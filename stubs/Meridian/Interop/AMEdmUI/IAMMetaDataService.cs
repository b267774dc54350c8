// Stand-in for the host's COM interop (not the real product): the metadata service (the script metadata of the vault).
using System.Runtime.InteropServices;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  [Guid("0d6e7c1b-5f3a-4b8e-a2d4-9c7f1e6b2a10")]
  public interface IAMMetaDataService
  {
    object MetaData { get; }
  }
}
