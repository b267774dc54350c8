// Stand-in for the AdvancedDataGridView tree grid (not the real control): the text column that shows the tree,
// each node's text indented by its level after its image.
using System.Drawing;
using System.Windows.Forms;

namespace AdvancedDataGridView
{
  public class TreeGridColumn : DataGridViewTextBoxColumn
  {
    public TreeGridColumn()
    {
      CellTemplate = new TreeGridCell();
    }
  }

  public class TreeGridCell : DataGridViewTextBoxCell
  {
    const int Indent = 16;

    /// <summary>
    /// Unlike the library's tree cell, this stub paints no expand or collapse glyph and no tree
    /// lines, only the level indent and node image.
    /// </summary>
    protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState,
      object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle,
      DataGridViewPaintParts paintParts)
    {
      var node = OwningRow as TreeGridNode;
      var images = (DataGridView as TreeGridView)?.ImageList;
      var left = node == null ? 0 : node.Level * Indent;
      cellStyle.Padding = new Padding(left + Indent, cellStyle.Padding.Top, cellStyle.Padding.Right, cellStyle.Padding.Bottom);
      base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
      if (node != null && images != null && node.ImageIndex >= 0 && node.ImageIndex < images.Images.Count)
      {
        graphics.DrawImage(images.Images[node.ImageIndex], cellBounds.X + left, cellBounds.Y + (cellBounds.Height - images.ImageSize.Height) / 2);
      }
    }
  }
}
