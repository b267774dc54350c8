using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using Excel = Microsoft.Office.Interop.Excel;
using GridDataSet = FenveTor.AssetManagement.UI.ModelsGridDataSet;
using Resources = FenveTor.AssetManagement.UI.AutoCadTagSync;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  public partial class AutoCadTagSyncPresenter
  {
    /// <summary>
    /// Sends the report to a new plain workbook, used when no template is chosen.
    /// </summary>
    /// <param name="excel">The excel.</param>
    /// <param name="tableRows">The table rows, in report order.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <remarks>
    /// The first row holds the column captions (tag id, status, types, object, link and drawing flags,
    /// then the custom columns); each table row follows in its own row.
    /// </remarks>
    /// <exception cref="AssetManagementException">
    /// Sending report to Excel failed.
    /// </exception>
    private void SendReportToSimpleWorkbook(Excel.Application excel, IList<GridDataSet.TagRow> tableRows, IWin32Window hostWindow)
    {
      if (excel == null) throw new ArgumentNullException("excel");
      if (tableRows == null) throw new ArgumentNullException("tableRows");

      Excel._Workbook workbook;

      try
      {
        workbook = excel.Workbooks.Add(Type.Missing);
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotCreateExcelWorkbook, e);
      }

      try
      {
        // Custom column values are evaluated for every row before they are written.
        foreach (var tableRow in tableRows)
        {
          ((IAutoCadTagSyncPresenter)this).PopulateCustomColumns(tableRow);
        }

        var columns = new[] { "Id", "Status", "TypeInVault", "TypeInFile", "ObjectDisplayName", "Referenced", "ExistsInFile" }
          .Select(name => this.table.Columns[name])
          .Concat(this.customDataColumns)
          .ToList();
        var worksheet = (Excel._Worksheet)workbook.ActiveSheet;

        for (var c = 0; c < columns.Count; c++)
        {
          worksheet.Cells[1, c + 1] = columns[c].Caption;
        }

        for (var r = 0; r < tableRows.Count; r++)
        {
          for (var c = 0; c < columns.Count; c++)
          {
            worksheet.Cells[r + 2, c + 1] = tableRows[r][columns[c]];
          }
        }

        var header = worksheet.Range[worksheet.Cells[1, 1], worksheet.Cells[1, columns.Count]];

        header.Font.Bold = true;
        header.EntireColumn.AutoFit();
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_SendingReportToExcelFailed, e);
      }
      finally
      {
        while (System.Runtime.InteropServices.Marshal.IsComObject(workbook) && System.Runtime.InteropServices.Marshal.ReleaseComObject(workbook) > 0) ;

        workbook = null;
      }
    }
  }
}
