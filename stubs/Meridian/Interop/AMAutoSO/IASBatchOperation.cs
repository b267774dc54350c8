// Stand-in for the host's COM interop (not the real product): a command run over a batch of documents: values kept over the batch by name (Argument[name]).
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Interop.AMAutoSO
{
  [Guid("6f1f4a52-93c4-4c0e-9c5e-1d2b7a8e3c01")]
  public interface IASBatchOperation
  {
    BCSArguments Argument { get; }
    void set_Argument(string name, ref object value);
  }
}
