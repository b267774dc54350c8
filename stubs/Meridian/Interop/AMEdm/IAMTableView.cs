// Stand-in for the host's COM object model (not the real product): a table view of folder contents (not in the stand-in).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMTableView
  {
    object GetMultipleRowColumns(int firstRow, int rowCount);
    int RowCount { get; }
  }
}
