// Stand-in for the host's COM object model (not the real product): the tables of the script service (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMAutoSO
{
  public interface IASVault
  {
    object get_Table(string name);
  }
}
