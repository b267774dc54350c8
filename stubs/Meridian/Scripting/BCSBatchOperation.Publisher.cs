// Stand-in for the host scripting API (not the real product): the batch operation as its COM object
// (IASBatchOperation: the arguments kept over the batch), and its abort, which stops the batch.
using FenveTor.InnoCielo.Interop.AMAutoSO;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSBatchOperation : IASBatchOperation
  {
    /// <summary>Set by Abort: the host runs the command on no further document of the batch.</summary>
    public bool Aborted { get; private set; }

    public void Abort() => Aborted = true;

    BCSArguments IASBatchOperation.Argument => Arguments;

    void IASBatchOperation.set_Argument(string name, ref object value) => Arguments[name] = value;
  }
}
