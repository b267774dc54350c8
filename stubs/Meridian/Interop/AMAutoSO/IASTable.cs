// Stand-in for the host's COM object model (not the real product): a table of the script service (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMAutoSO
{
  public interface IASTable
  {
    object GetValues(ref object matchColumns, ref object matchValues, ref object outColumns, ref object distinct, ref object orderBy, ref object fieldsInfo);
    object ColumnsInfo { get; }
  }
}
