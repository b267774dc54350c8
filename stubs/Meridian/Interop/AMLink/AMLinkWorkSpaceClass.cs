// Stand-in for the host's asset-link COM component (not the real product): its workspace gives the
// asset-link document of a vault document (the document's COM object), whose properties dialog lists
// the document's stored properties for editing; OK writes the edited values to the vault.
using System;
using System.Linq;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Interop.AMLink
{
  public class AMLinkWorkSpaceClass
  {
    bool initialised;

    public void Initialise()
    {
      initialised = true;
    }

    public AMLinkDocument GetAMLinkDocFromAMDoc(object amDocument, object options)
    {
      if (!initialised)
      {
        throw new InvalidOperationException("The workspace is not initialised.");
      }
      return amDocument is BCDocument document ? new AMLinkDocument(document) : null;
    }
  }

  public class AMLinkDocument
  {
    readonly BCDocument document;

    internal AMLinkDocument(BCDocument document)
    {
      this.document = document;
    }

    /// <summary>Shows the properties dialog; true when the user saved the changes with OK.</summary>
    public bool EditAMPropertiesDlg()
    {
      using (var dialog = new Form { Name = "AMPropertiesDialog", Text = document.Name + " - Properties", Width = 420, Height = 300 })
      using (var grid = new DataGridView { Name = "Properties", Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false })
      using (var ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom })
      {
        grid.Columns.Add("Name", "Property");
        grid.Columns.Add("Value", "Value");
        grid.Columns[0].ReadOnly = true;
        foreach (var property in document.Data.Properties)
        {
          grid.Rows.Add(property.Name, property.Value);
        }
        dialog.Controls.Add(grid);
        dialog.Controls.Add(ok);
        dialog.AcceptButton = ok;
        if (dialog.ShowDialog() != DialogResult.OK)
        {
          return false;
        }
        grid.EndEdit();
        foreach (var row in grid.Rows.Cast<DataGridViewRow>())
        {
          document.Data.SetProperty((string)row.Cells[0].Value, Convert.ToString(row.Cells[1].Value));
        }
        return true;
      }
    }
  }
}
