// Stand-in for the host client API (not the real product): a document's properties dialog. It lists the
// document's stored properties and the vault's other defined ones, read-only when its options say so; OK writes
// the changed values to the vault.
using System;
using System.Linq;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCPropertiesDialog : IDisposable
  {
    public BCPropertiesDialog(Server.BCDocument document, BCServiceProvider services)
    {
      Document = document ?? throw new ArgumentNullException(nameof(document));
    }

    public Server.BCDocument Document { get; private set; }

    public CommonDialogFlags Options { get; set; }

    public DialogResult ShowDialog(IWin32Window owner)
    {
      return Show(Document, "PropertiesDialog", (Options & CommonDialogFlags.ReadOnly) != 0, owner);
    }

    /// <summary>The properties dialog of the stand-in's client and of its asset-link component.</summary>
    internal static DialogResult Show(Server.BCDocument document, string name, bool readOnly, IWin32Window owner)
    {
      using (var dialog = new Form { Name = name, Text = document.Name + " - Properties", Width = 420, Height = 300 })
      using (var grid = new DataGridView { Name = "Properties", Dock = DockStyle.Fill, ReadOnly = readOnly, AllowUserToAddRows = false, AllowUserToDeleteRows = false })
      using (var ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom })
      using (var cancel = new Button { Name = "Cancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom })
      {
        grid.Columns.Add("Name", "Property");
        grid.Columns.Add("Value", "Value");
        grid.Columns[0].ReadOnly = true;
        foreach (var property in document.Data.Properties.Select(p => p.Name).Union(document.Repository.Vault.PropertySets.SelectMany(s => s.PropertyDefs.Select(d => s.Name + "." + d.Name))))
        {
          grid.Rows.Add(property, document.Data.GetProperty(property));
        }
        dialog.Controls.AddRange(new Control[] { grid, ok, cancel });
        dialog.AcceptButton = ok;
        dialog.CancelButton = cancel;
        var result = dialog.ShowDialog(owner);
        if (result == DialogResult.OK && !readOnly)
        {
          grid.EndEdit();
          foreach (var row in grid.Rows.Cast<DataGridViewRow>().Where(r => Convert.ToString(r.Cells[1].Value) != (document.Data.GetProperty((string)r.Cells[0].Value) ?? "")))
          {
            document.Data.SetProperty((string)row.Cells[0].Value, Convert.ToString(row.Cells[1].Value));
          }
        }
        return result;
      }
    }

    public void Dispose() { }
  }
}
