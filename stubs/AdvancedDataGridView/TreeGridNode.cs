// Stand-in for the AdvancedDataGridView tree grid (not the real control): a row of the grid that is a tree node.
using System.Windows.Forms;

namespace AdvancedDataGridView
{
  public class TreeGridNode : DataGridViewRow
  {
    internal TreeGridNode(TreeGridView grid, TreeGridNode parent)
    {
      Parent = parent;
      Level = parent == null ? 1 : parent.Level + 1;
      Nodes = new TreeGridNodeCollection(grid, this);
      IsExpanded = true;
    }

    internal TreeGridNode Parent { get; private set; }

    /// <summary>1 for a top-level node, one more for each level below.</summary>
    public int Level { get; private set; }

    public TreeGridNodeCollection Nodes { get; private set; }

    public int ImageIndex { get; set; } = -1;

    public bool IsExpanded { get; private set; }

    public void Expand()
    {
      IsExpanded = true;
      Nodes.ShowAll(true);
    }

    public void Collapse()
    {
      IsExpanded = false;
      Nodes.ShowAll(false);
    }

    /// <summary>The row index after this node and all its descendants.</summary>
    internal int EndIndex
    {
      get { return Nodes.Count == 0 ? Index + 1 : Nodes[Nodes.Count - 1].EndIndex; }
    }
  }
}
