// Stand-in for the Excel interop types (not the real product): what a report made from a template
// asks for: the workbook's defined names, the ranges they refer to (with their areas), offsets and
// resizes of ranges, inserting and deleting the cells of a range, and the n-th cell of a range
// (Cells[n, Type.Missing], row by row). Ranges from names, offsets and resizes follow the cells when
// rows are inserted or deleted, as Excel's do (ClosedXML keeps them up to date).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
  public enum XlInsertShiftDirection { xlShiftToRight = -4161, xlShiftDown = -4121 }
  public enum XlInsertFormatOrigin { xlFormatFromLeftOrAbove = 0, xlFormatFromRightOrBelow = 1 }
  public enum XlDeleteShiftDirection { xlShiftToLeft = -4159, xlShiftUp = -4162 }

  public partial class _Workbook
  {
    public Names Names => new Names(Book);
  }

  public class Names
  {
    readonly XLWorkbook book;

    internal Names(XLWorkbook book) { this.book = book; }

    public Name Item(object index)
    {
      var name = book.DefinedName(Convert.ToString(index));
      if (name == null)
      {
        throw new COMException("The workbook has no name " + index + ".");
      }
      return new Name(name);
    }
  }

  public class Name
  {
    readonly IXLDefinedName name;

    internal Name(IXLDefinedName name) { this.name = name; }

    public string Value => "=" + name.RefersTo;

    public object RefersToRange
    {
      get
      {
        var areas = name.Ranges.Select(Range.Live).ToList();
        if (areas.Count == 0)
        {
          throw new COMException("The name " + name.Name + " refers to no cells.");
        }
        areas[0].areas = areas;
        return areas[0];
      }
    }
  }

  public class Areas
  {
    readonly List<Range> areas;

    internal Areas(List<Range> areas) { this.areas = areas; }

    public int Count => areas.Count;

    public object this[int index] => areas[index - 1];
  }

  /// <summary>Range.Rows: only its count is asked for.</summary>
  public class RangeRows
  {
    internal RangeRows(int count) { Count = count; }

    public int Count { get; private set; }
  }

  /// <summary>Range.Offset[rows] and Range.Resize[rows].</summary>
  public class RangeShift
  {
    readonly Func<int, Range> shift;

    internal RangeShift(Func<int, Range> shift) { this.shift = shift; }

    public Range this[object rows] => shift(Convert.ToInt32(rows));
  }

  public partial class Range
  {
    IXLRange live;
    internal List<Range> areas;

    internal static Range Live(IXLRange range)
    {
      var address = range.RangeAddress;
      return new Range(range.Worksheet, address.FirstAddress.RowNumber, address.FirstAddress.ColumnNumber,
        address.LastAddress.RowNumber, address.LastAddress.ColumnNumber) { live = range };
    }

    /// <summary>Where a live range's cells are now.</summary>
    void Follow()
    {
      if (live != null)
      {
        var address = live.RangeAddress;
        Row = address.FirstAddress.RowNumber;
        Column = address.FirstAddress.ColumnNumber;
        LastRow = address.LastAddress.RowNumber;
        LastColumn = address.LastAddress.ColumnNumber;
      }
    }

    void Position(object row, object column, out int r, out int c)
    {
      Follow();
      if (column == Type.Missing)
      {
        var width = LastColumn - Column + 1;
        var n = Convert.ToInt32(row) - 1;
        r = Row + n / width;
        c = Column + n % width;
      }
      else
      {
        r = Row + Convert.ToInt32(row) - 1;
        c = Column + Convert.ToInt32(column) - 1;
      }
    }

    public RangeRows Rows
    {
      get { Follow(); return new RangeRows(LastRow - Row + 1); }
    }

    public int Count
    {
      get { Follow(); return (LastRow - Row + 1) * (LastColumn - Column + 1); }
    }

    public RangeShift Offset => new RangeShift(rows => { Follow(); return Live(sheet.Range(Row + rows, Column, LastRow + rows, LastColumn)); });

    public RangeShift Resize => new RangeShift(rows => { Follow(); return Live(sheet.Range(Row, Column, Row + rows - 1, LastColumn)); });

    public Areas Areas => new Areas(areas ?? new List<Range> { this });

    public object Insert(XlInsertShiftDirection shift, XlInsertFormatOrigin origin)
    {
      Follow();
      XL.InsertRowsAbove(LastRow - Row + 1);
      return true;
    }

    public object Delete(XlDeleteShiftDirection shift)
    {
      Follow();
      XL.Delete(XLShiftDeletedCells.ShiftCellsUp);
      return true;
    }
  }
}
