// Stand-in for the AdvancedDataGridView tree grid (not the real control): a DataGridView whose rows are tree
// nodes. Top-level nodes are in Nodes; a node's children follow it in the rows and hide when it collapses.
using System.Windows.Forms;

namespace AdvancedDataGridView
{
  public class TreeGridView : DataGridView
  {
    public TreeGridView()
    {
      Nodes = new TreeGridNodeCollection(this, null);
    }

    public TreeGridNodeCollection Nodes { get; private set; }

    /// <summary>The images that the tree column draws before a node's text, by the node's ImageIndex.</summary>
    public ImageList ImageList { get; set; }

    public TreeGridNode GetNodeForRow(int index)
    {
      return Rows[index] as TreeGridNode;
    }

    public TreeGridNode GetNodeForRow(DataGridViewRow row)
    {
      return row as TreeGridNode;
    }
  }
}
