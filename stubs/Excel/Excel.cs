// Stand-in for the Excel interop types that the suite calls (not the real product). There is no Excel
// here: a workbook is a ClosedXML workbook, and when the user is given control of the application
// (UserControl = true) every open workbook is written as an .xlsx file into the folder named by the
// setting FENVETOR_EXCEL_DIR (default: <temp>/ExcelReports).
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
  public enum XlBordersIndex { xlInsideHorizontal = 12, xlInsideVertical = 11, xlEdgeBottom = 9, xlEdgeLeft = 7, xlEdgeRight = 10, xlEdgeTop = 8 }
  public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }
  public enum XlLineStyle { xlContinuous = 1, xlLineStyleNone = -4142 }
  public enum XlColorIndex { xlColorIndexAutomatic = -4105, xlColorIndexNone = -4142 }
  public enum XlHAlign { xlHAlignCenter = -4108, xlHAlignCenterAcrossSelection = 7, xlHAlignLeft = -4131, xlHAlignRight = -4152, xlHAlignGeneral = 1 }
  public enum XlVAlign { xlVAlignBottom = -4107, xlVAlignCenter = -4108, xlVAlignTop = -4160 }

  [ProgId("Excel.Application")]
  public class Application
  {
    public Application()
    {
      // Unlike Excel, which starts its own process here, this stub only reads the folder setting
      // and creates that folder; the COMException is thrown when the folder cannot be created.
      var dir = Environment.GetEnvironmentVariable("FENVETOR_EXCEL_DIR");
      OutputFolder = string.IsNullOrEmpty(dir) ? Path.Combine(Path.GetTempPath(), "ExcelReports") : dir;
      try
      {
        Directory.CreateDirectory(OutputFolder);
      }
      catch (Exception ex)
      {
        throw new COMException("Excel cannot be started: " + ex.Message, ex);
      }
      Workbooks = new Workbooks(this);
    }

    internal string OutputFolder { get; private set; }

    /// <summary>
    /// Visible is only stored in this stub, while Excel shows or hides its window.
    /// </summary>
    public bool Visible { get; set; }

    public Workbooks Workbooks { get; private set; }

    bool userControl;

    /// <summary>Handing the application to the user writes its workbooks out.</summary>
    public bool UserControl
    {
      get { return userControl; }
      set
      {
        userControl = value;
        if (value)
        {
          foreach (var workbook in Workbooks.Items)
          {
            workbook.Book.SaveAs(workbook.FullName);
          }
        }
      }
    }
  }

  public class Workbooks
  {
    readonly Application application;
    internal readonly List<_Workbook> Items = new List<_Workbook>();

    internal Workbooks(Application application)
    {
      this.application = application;
    }

    public _Workbook Add(object template)
    {
      // Excel names a new workbook Book1, Book2 and so on without saving it, but here FullName is
      // at once a timestamped file path in the output folder.
      var workbook = new _Workbook(Path.Combine(application.OutputFolder, "Book" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + ".xlsx"), template as string);
      Items.Add(workbook);
      return workbook;
    }
  }

  public partial class _Workbook
  {
    internal readonly XLWorkbook Book;

    /// <summary>A new workbook, or one made from a template file (which stays unchanged).</summary>
    internal _Workbook(string fullName, string template)
    {
      FullName = fullName;
      Book = template != null ? new XLWorkbook(template) : new XLWorkbook();
      ActiveSheet = new _Worksheet(template != null ? Book.Worksheet(1) : Book.AddWorksheet("Sheet1"));
    }

    public string FullName { get; private set; }

    public object ActiveSheet { get; private set; }
  }

  public class _Worksheet
  {
    internal readonly IXLWorksheet Sheet;

    internal _Worksheet(IXLWorksheet sheet)
    {
      Sheet = sheet;
      Cells = new Range(sheet, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber);
      Range = new RangeIndexer(this);
    }

    public Range Cells { get; private set; }

    public RangeIndexer Range { get; private set; }

    public Range get_Range(object cell1, object cell2)
    {
      // Excel also accepts address strings such as "A1" for cell1 and cell2, but this stub casts
      // both to Range, so a string fails with an InvalidCastException.
      var first = (Range)cell1;
      var last = (Range)(cell2 ?? cell1);
      return new Range(Sheet, first.Row, first.Column, last.LastRow, last.LastColumn);
    }
  }

  /// <summary>Worksheet.Range[cell1, cell2].</summary>
  public class RangeIndexer
  {
    readonly _Worksheet sheet;

    internal RangeIndexer(_Worksheet sheet)
    {
      this.sheet = sheet;
    }

    public Range this[object cell1, object cell2] => sheet.get_Range(cell1, cell2);
  }

  public partial class Range
  {
    readonly IXLWorksheet sheet;

    internal Range(IXLWorksheet sheet, int row, int column, int lastRow, int lastColumn)
    {
      this.sheet = sheet;
      Row = Math.Min(row, lastRow);
      Column = Math.Min(column, lastColumn);
      LastRow = Math.Max(row, lastRow);
      LastColumn = Math.Max(column, lastColumn);
    }

    internal int Row { get; private set; }
    internal int Column { get; private set; }
    internal int LastRow { get; private set; }
    internal int LastColumn { get; private set; }

    IXLRange XL => sheet.Range(Row, Column, LastRow, LastColumn);

    public Range Cells => this;

    /// <summary>The cell at a position relative to the range's first cell; setting it sets the cell's value.</summary>
    public dynamic this[object row, object column]
    {
      get
      {
        int r, c;
        Position(row, column, out r, out c);
        return new Range(sheet, r, c, r, c);
      }
      set
      {
        int r, c;
        Position(row, column, out r, out c);
        var cell = sheet.Cell(r, c);
        cell.Value = value is Range || value is DBNull ? Blank.Value : XLCellValue.FromObject((object)value);
      }
    }

    public dynamic Font => new RangeFont(XL.Style.Font);

    public dynamic Interior => new RangeInterior(XL.Style.Fill);

    public dynamic Borders => new RangeBorders(XL.Style.Border);

    public object NumberFormat
    {
      get { return XL.Style.NumberFormat.Format; }
      set { XL.Style.NumberFormat.Format = Convert.ToString(value); }
    }

    public object HorizontalAlignment
    {
      set
      {
        XL.Style.Alignment.Horizontal = (XlHAlign)value == XlHAlign.xlHAlignCenterAcrossSelection ? XLAlignmentHorizontalValues.CenterContinuous
          : (XlHAlign)value == XlHAlign.xlHAlignCenter ? XLAlignmentHorizontalValues.Center
          : (XlHAlign)value == XlHAlign.xlHAlignLeft ? XLAlignmentHorizontalValues.Left
          : (XlHAlign)value == XlHAlign.xlHAlignRight ? XLAlignmentHorizontalValues.Right : XLAlignmentHorizontalValues.General;
      }
    }

    public object VerticalAlignment
    {
      set
      {
        XL.Style.Alignment.Vertical = (XlVAlign)value == XlVAlign.xlVAlignCenter ? XLAlignmentVerticalValues.Center
          : (XlVAlign)value == XlVAlign.xlVAlignTop ? XLAlignmentVerticalValues.Top : XLAlignmentVerticalValues.Bottom;
      }
    }

    public Range EntireColumn => new Range(sheet, 1, Column, XLHelper.MaxRowNumber, LastColumn);

    public object AutoFit()
    {
      sheet.Columns(Column, LastColumn).AdjustToContents();
      return true;
    }

    public object Select()
    {
      XL.Select();
      return true;
    }

    public object BorderAround(object lineStyle, XlBorderWeight weight, XlColorIndex colorIndex, object color)
    {
      // The color index and color arguments are ignored here, so the border keeps its current
      // color, whereas Excel applies them.
      XL.Style.Border.OutsideBorder = (XlLineStyle)Convert.ToInt32(lineStyle) == XlLineStyle.xlLineStyleNone ? XLBorderStyleValues.None : RangeBorders.Style(weight);
      return true;
    }
  }

  public class RangeFont
  {
    readonly IXLFont font;

    internal RangeFont(IXLFont font) { this.font = font; }

    public object Size { set { font.FontSize = Convert.ToDouble(value); } }
    public object Bold { set { font.Bold = Convert.ToBoolean(value); } }
    public object Color { set { font.FontColor = XLColor.FromColor(System.Drawing.ColorTranslator.FromOle(Convert.ToInt32(value))); } }
  }

  public class RangeInterior
  {
    readonly IXLFill fill;

    internal RangeInterior(IXLFill fill) { this.fill = fill; }

    public object Color { set { fill.BackgroundColor = XLColor.FromColor(System.Drawing.ColorTranslator.FromOle(Convert.ToInt32(value))); } }
  }

  public class RangeBorders
  {
    readonly IXLBorder border;

    internal RangeBorders(IXLBorder border) { this.border = border; }

    public RangeBorder this[XlBordersIndex index] => new RangeBorder(border, index);

    internal static XLBorderStyleValues Style(XlBorderWeight weight)
    {
      return weight == XlBorderWeight.xlMedium ? XLBorderStyleValues.Medium
        : weight == XlBorderWeight.xlThick ? XLBorderStyleValues.Thick
        : weight == XlBorderWeight.xlHairline ? XLBorderStyleValues.Hair : XLBorderStyleValues.Thin;
    }
  }

  public class RangeBorder
  {
    readonly IXLBorder border;
    readonly XlBordersIndex index;

    internal RangeBorder(IXLBorder border, XlBordersIndex index) { this.border = border; this.index = index; }

    public object Weight
    {
      set
      {
        var style = RangeBorders.Style((XlBorderWeight)Convert.ToInt32(value));
        switch (index)
        {
          case XlBordersIndex.xlInsideHorizontal: border.InsideBorder = style; break;
          // Either inside index sets ClosedXML's InsideBorder, which draws all inner lines,
          // horizontal and vertical, while Excel sets only the lines of the given direction.
          case XlBordersIndex.xlInsideVertical: border.InsideBorder = style; break;
          case XlBordersIndex.xlEdgeBottom: border.BottomBorder = style; break;
          case XlBordersIndex.xlEdgeTop: border.TopBorder = style; break;
          case XlBordersIndex.xlEdgeLeft: border.LeftBorder = style; break;
          default: border.RightBorder = style; break;
        }
      }
    }
  }
}
