// Stand-in for the DataGridViewAutoFilter grid library (not the real one): a column header cell with a
// drop-down button at its right edge. The drop-down lists the column's values; picking one filters the
// grid's BindingSource to that value, "(All)" takes the column's filter off.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DataGridViewAutoFilter
{
  public class DataGridViewAutoFilterColumnHeaderCell : DataGridViewColumnHeaderCell
  {
    const int ButtonWidth = 14;

    public DataGridViewAutoFilterColumnHeaderCell() { }

    public DataGridViewAutoFilterColumnHeaderCell(DataGridViewColumnHeaderCell oldHeaderCell)
    {
      Value = oldHeaderCell.Value;
      ToolTipText = oldHeaderCell.ToolTipText;
      ContextMenuStrip = oldHeaderCell.ContextMenuStrip;
      Tag = oldHeaderCell.Tag;
      if (oldHeaderCell.HasStyle)
      {
        Style = oldHeaderCell.Style;
      }
    }

    /// <summary>Empty when the grid shows all its rows, else "N of M records".</summary>
    public static string GetFilterStatus(DataGridView dataGridView)
    {
      var source = dataGridView.DataSource as BindingSource;
      if (source == null || string.IsNullOrEmpty(source.Filter))
      {
        return string.Empty;
      }
      var view = source.List as DataView;
      return string.Format("{0} of {1} records", source.Count, view != null ? view.Table.Rows.Count : source.Count);
    }

    public static void RemoveFilter(DataGridView dataGridView)
    {
      (dataGridView.DataSource as BindingSource)?.RemoveFilter();
    }

    /// <summary>Filters the grid to the rows whose value in this column is the given one (null: all rows).</summary>
    public void Filter(string value)
    {
      var source = (BindingSource)DataGridView.DataSource;
      source.Filter = value == null ? null
        : string.Format("Convert([{0}], 'System.String') = '{1}'", OwningColumn.DataPropertyName.Replace("]", "\\]"), value.Replace("'", "''"));
    }

    protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState,
      object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle,
      DataGridViewPaintParts paintParts)
    {
      base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
      var x = cellBounds.Right - ButtonWidth + 3;
      var y = cellBounds.Top + cellBounds.Height / 2 - 2;
      graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(x, y), new Point(x + 8, y), new Point(x + 4, y + 4) });
    }

    protected override void OnMouseDown(DataGridViewCellMouseEventArgs e)
    {
      var source = DataGridView?.DataSource as BindingSource;
      if (e.X < Size.Width - ButtonWidth || source == null || !source.SupportsFiltering || !OwningColumn.IsDataBound)
      {
        base.OnMouseDown(e);
        return;
      }
      var view = (DataView)source.List;
      var values = view.Table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted)
        .Select(r => Convert.ToString(r[OwningColumn.DataPropertyName])).Distinct().OrderBy(v => v);
      var menu = new ContextMenuStrip();
      menu.Items.Add("(All)", null, (s, a) => Filter(null));
      foreach (var v in values)
      {
        menu.Items.Add(v, null, (s, a) => Filter(((ToolStripItem)s).Text));
      }
      var cell = DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, false);
      menu.Show(DataGridView, new Point(cell.Right - ButtonWidth, cell.Bottom));
    }
  }
}
