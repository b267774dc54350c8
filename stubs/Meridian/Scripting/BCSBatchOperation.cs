// Stand-in for the host API (not the real product): a command run over a batch of documents. The
// parts that use it add its members.
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSBatchOperation
  {
  }
}
