// Stand-in for the AdvancedDataGridView tree grid (not the real control): the child nodes of a node, or the
// top-level nodes of the grid.
using System.Collections;
using System.Collections.Generic;

namespace AdvancedDataGridView
{
  public class TreeGridNodeCollection : IEnumerable<TreeGridNode>
  {
    readonly TreeGridView grid;
    readonly TreeGridNode owner;
    readonly List<TreeGridNode> nodes = new List<TreeGridNode>();

    internal TreeGridNodeCollection(TreeGridView grid, TreeGridNode owner)
    {
      this.grid = grid;
      this.owner = owner;
    }

    public int Count
    {
      get { return nodes.Count; }
    }

    public TreeGridNode this[int index]
    {
      get { return nodes[index]; }
    }

    /// <summary>Adds a node with these cell values, in column order, as the last child.</summary>
    public TreeGridNode Add(params object[] values)
    {
      var node = new TreeGridNode(grid, owner);
      node.CreateCells(grid);
      node.SetValues(values);
      var index = nodes.Count > 0 ? nodes[nodes.Count - 1].EndIndex : owner == null ? grid.Rows.Count : owner.Index + 1;
      nodes.Add(node);
      grid.Rows.Insert(index, node);
      node.Visible = owner == null || (owner.IsExpanded && owner.Visible);
      return node;
    }

    public void Clear()
    {
      foreach (var node in nodes)
      {
        node.Nodes.Clear();
        grid.Rows.Remove(node);
      }
      nodes.Clear();
    }

    internal void ShowAll(bool visible)
    {
      foreach (var node in nodes)
      {
        node.Visible = visible;
        node.Nodes.ShowAll(visible && node.IsExpanded);
      }
    }

    public IEnumerator<TreeGridNode> GetEnumerator()
    {
      return nodes.GetEnumerator();
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
      return nodes.GetEnumerator();
    }
  }
}
