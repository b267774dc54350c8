// Stand-in for the host's COM object model (not the real product): how a repository is opened.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public enum TRANSACTIONMODE { TM_PROTECTED }
}
