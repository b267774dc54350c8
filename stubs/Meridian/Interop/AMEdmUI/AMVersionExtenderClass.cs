// Stand-in for the host's COM object model (not the real product): submits working copies. The stand-in vault keeps
// no working copies, so submitting one releases the document given to Init in the stand-in's workflow.
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMVersionExtenderClass : IAMVersionExtender
  {
    AMDocumentObject document;

    public void Init(object document, int parentWindow, object services) { this.document = document as AMDocumentObject; }
    public void SubmitWorkingCopy(bool silent) { document.ChangeState(DWF_STATES.DWF_STATE_ATTRIBUTE_RELEASED, "", document.Repository.User); }
  }
}
