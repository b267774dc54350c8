// Stand-in for the host's dialogs (not the real product): one plain list to pick from, with OK and Cancel.
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  static class StandInPicker
  {
    /// <summary>The index of the item picked, or -1 when the dialog is cancelled.</summary>
    internal static int Pick(string title, string[] items, int selected, string name = null, IWin32Window owner = null)
    {
      using (var form = new Form { Name = name, Text = title, Width = 420, Height = 320, StartPosition = FormStartPosition.CenterScreen })
      {
        var list = new ListBox { Name = "Items", Dock = DockStyle.Fill };
        list.Items.AddRange(items);
        list.SelectedIndex = selected < items.Length ? selected : -1;
        var ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
        var cancel = new Button { Name = "Cancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
        form.Controls.AddRange(new Control[] { list, ok, cancel });
        form.AcceptButton = ok;
        form.CancelButton = cancel;
        return form.ShowDialog(owner) == DialogResult.OK ? list.SelectedIndex : -1;
      }
    }
  }
}
