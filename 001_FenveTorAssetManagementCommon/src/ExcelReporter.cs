/*
 * Opens a new, visible Excel instance through COM interop and writes a DataTable into the active
 * sheet of a fresh workbook. The layout is a title row, then a header row built from the column
 * names, then one row per data row, followed by fonts, fill colour, borders and column autofit.
 * Nested try/finally blocks restore the thread culture and release the worksheet, workbook and
 * application references in the reverse order they were obtained. Each failing stage raises an
 * ExcelReporterException carrying a message from AssetManagement_Common. Anything else is wrapped
 * by the outer catch, and on success Excel stays open under the user's control.
 */
namespace FenveTor.AssetManagement.Common
{
    using System;
    using System.Data;
    using System.Drawing;
    using System.Globalization;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Threading;

    using Microsoft.Office.Interop.Excel;

    /// <summary>
    /// Standard methods to send information to excel
    /// </summary>
    public static class ExcelReporter
    {
        /// <summary>
        /// Sends the specified data to Excel.
        /// </summary>
        /// <param name="dataTable">The data table.</param>
        /// <param name="titleText">The title text.</param>
        public static void Send(System.Data.DataTable dataTable, string titleText)
        {
            // The null check sits inside this try, so a null table reaches the caller as an
            // ExcelReporterException wrapping the ArgumentNullException, not as the bare
            // ArgumentNullException.
            try
            {
                if (dataTable == null)
                {
                    throw new ArgumentNullException("dataTable");
                }

                Application application = null;
                try
                {
                    // Any failure creating the COM application object is reported with the
                    // CannotStartExcel message and the original exception kept as inner.
                    application = new Application();
                }
                catch (Exception ex)
                {
                    throw new ExcelReporterException(AssetManagement_Common.ExcelReporter_ErrorMsg_CannotStartExcel, ex);
                }

                try
                {
                    application.Visible = true;

                    CultureInfo previousCulture = Thread.CurrentThread.CurrentCulture;
                    // Every Excel call below runs under en-US, and the finally at the end of this
                    // block puts the caller's culture back even when a step throws.
                    Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
                    try
                    {
                        _Workbook workbook;
                        try
                        {
                            // Missing.Value leaves the optional template argument at its default,
                            // so Excel adds a standard blank workbook.
                            workbook = application.Workbooks.Add(Missing.Value);
                        }
                        catch (Exception ex)
                        {
                            throw new ExcelReporterException(AssetManagement_Common.ExcelReporter_ErrorMsg_CannotCreateWorkbook, ex);
                        }

                        try
                        {
                            _Worksheet worksheet;
                            try
                            {
                                // ActiveSheet is returned as a plain object and must be cast
                                // before the worksheet members can be used.
                                worksheet = (_Worksheet)workbook.ActiveSheet;
                            }
                            catch (Exception ex)
                            {
                                throw new ExcelReporterException(AssetManagement_Common.ExcelReporter_ErrorMsg_CannotCreateSheet, ex);
                            }

                            try
                            {
                                const int HEADER_ROW = 1;

                                const int INITIAL_COLUMN = 1;
                                int finalColumn = INITIAL_COLUMN + dataTable.Columns.Count - 1;

                                int initialRow = HEADER_ROW;
                                // Fixed layout: row 1 holds the title, row 2 the headers, and row
                                // 3 onward the body.
                                int initialTableRow = initialRow + 1;

                                int initialBodyRow = initialTableRow + 1;
                                // For example, 5 data rows give body rows 3 to 7, and 3 columns
                                // give columns 1 to 3 from finalColumn above.
                                int finalBodyRow = initialBodyRow + dataTable.Rows.Count - 1;

                                //
                                // Write title
                                //
                                Range titleFirstCell = worksheet.Cells[initialRow, INITIAL_COLUMN];
                                Range titleLastCell = worksheet.Cells[initialRow, finalColumn];

                                // The title range spans the full table width so that centring
                                // across the selection centres the title over every column.
                                Range titleCells = worksheet.get_Range(titleFirstCell, titleLastCell);
                                titleCells.Font.Size = 14;
                                titleCells.Font.Color = ColorTranslator.ToOle(Color.DarkBlue);

                                // Cells on a range are indexed relative to the range's top-left
                                // corner, so [1,1] here is worksheet cell A1.
                                titleCells.Cells[HEADER_ROW, INITIAL_COLUMN] = titleText;
                                titleCells.Select();
                                // The text stays in the first cell but is displayed centred across
                                // the whole title range.
                                titleCells.HorizontalAlignment = XlHAlign.xlHAlignCenterAcrossSelection;

                                //
                                // Write headers
                                //
                                Range tableHeaderFirstCell = worksheet.Cells[initialTableRow, INITIAL_COLUMN];
                                Range tableHeaderLastCell = worksheet.Cells[initialTableRow, finalColumn];

                                Range tableHeaderCells = worksheet.get_Range(tableHeaderFirstCell, tableHeaderLastCell);
                                tableHeaderCells.Font.Bold = true;
                                tableHeaderCells.VerticalAlignment = XlVAlign.xlVAlignCenter;
                                tableHeaderCells.Interior.Color = ColorTranslator.ToOle(Color.LightGray);

                                for (int i = 0; i < dataTable.Columns.Count; i++)
                                {
                                    int column = INITIAL_COLUMN + i;
                                    worksheet.Cells[initialTableRow, column] = dataTable.Columns[i].ColumnName;

                                    // If the data type is a string, set the format before writing the data
                                    // This is specially important to keep numeric info. ex. IPs, Zips, etc.
                                    if (dataTable.Columns[i].DataType == typeof(string))
                                    {
                                        // With 5 data rows this covers rows 3 to 7 of that column
                                        // only, leaving the header cell in its default format.
                                        Range stringColumnRange = worksheet.Range[worksheet.Cells[initialBodyRow, column], worksheet.Cells[finalBodyRow, column]];
                                        stringColumnRange.NumberFormat = "@";
                                    }
                                }

                                //
                                // Write report body
                                //
                                Range tableBodyCells = worksheet.Range[worksheet.Cells[initialBodyRow, INITIAL_COLUMN], worksheet.Cells[finalBodyRow, finalColumn]];

                                // Each cell is written with its own COM call, so the time taken
                                // grows with rows times columns.
                                for (int i = 0; i < dataTable.Rows.Count; i++)
                                {
                                    int tableRow = initialBodyRow + i;
                                    object[] rowData = dataTable.Rows[i].ItemArray;

                                    for (int j = 0; j < rowData.Length; j++)
                                    {
                                        // ItemArray follows the DataTable's column order, so value
                                        // j lands under the header written for column j.
                                        worksheet.Cells[tableRow, INITIAL_COLUMN + j] = rowData[j];
                                    }
                                }

                                // This range covers the header row and all body rows; AutoFit
                                // widens the whole worksheet columns to fit their contents.
                                Range tableCells = worksheet.Range[worksheet.Cells[initialTableRow, INITIAL_COLUMN], worksheet.Cells[finalBodyRow, finalColumn]];
                                tableCells.EntireColumn.AutoFit();

                                tableHeaderCells.Borders[XlBordersIndex.xlInsideVertical].Weight = (int)XlBorderWeight.xlThin;
                                // The header gets thin vertical lines inside and a medium outline
                                // around it; the body and the whole table are outlined the same
                                // way below.
                                tableHeaderCells.BorderAround((int)XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic, null);

                                tableBodyCells.Borders[XlBordersIndex.xlInsideVertical].Weight = (int)XlBorderWeight.xlThin;
                                tableBodyCells.Borders[XlBordersIndex.xlInsideHorizontal].Weight = (int)XlBorderWeight.xlThin;

                                tableCells.BorderAround((int)XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic, null);

                                ((Range)tableBodyCells[1, 1]).Select();

                                application.Visible = true;
                                // With UserControl set, Excel is not closed when the COM
                                // references are released in the finally blocks, so the workbook
                                // remains open for the user.
                                application.UserControl = true;
                            }
                            finally
                            {
                                // ReleaseComObject returns the remaining count on the runtime
                                // callable wrapper, so the loop repeats until that count reaches
                                // zero.
                                while (Marshal.IsComObject(worksheet) && Marshal.ReleaseComObject(worksheet) > 0) { }

                                worksheet = null;
                            }
                        }
                        finally
                        {
                            // The same release loop as for the worksheet, run after the worksheet
                            // is released because the workbook was obtained before it.
                            while (Marshal.IsComObject(workbook) && Marshal.ReleaseComObject(workbook) > 0) { }

                            workbook = null;
                        }
                    }
                    finally
                    {
                        Thread.CurrentThread.CurrentCulture = previousCulture;
                    }
                }
                finally
                {
                    // Released last, since the application reference was the first one acquired.
                    while (Marshal.IsComObject(application) && Marshal.ReleaseComObject(application) > 0) { }

                    application = null;
                }
            }
            catch (Exception ex)
            {
                // Stage-specific errors are rethrown with their stack intact; only unexpected
                // exceptions get the generic SendingReportToExcelFailed wrapper.
                if (ex is ExcelReporterException)
                    throw;

                throw new ExcelReporterException(AssetManagement_Common.ExcelReporter_ErrorMsg_SendingReportToExcelFailed, ex);
            }
        }
    }
}
