// Stand-in for the host's asset-link COM component (not the real product): its workspace gives the
// asset-link document of a vault document (the document's COM object), whose properties dialog lists
// the document's stored properties for editing; OK writes the edited values to the vault.
using System;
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
      return Meridian.Client.BCPropertiesDialog.Show(document, "AMPropertiesDialog", false, null) == DialogResult.OK;
    }
  }
}
