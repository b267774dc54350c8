// Stand-in for the host's COM object model (not the real product): changes the workflow state of the document given
// to Init, in the stand-in's one workflow (new → released).
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMSDWFExtenderClass : IAMSDWFExtender
  {
    AMEdm.AMDocumentObject document;

    public void Init(object document, int parentWindow, object services) { this.document = document as AMEdm.AMDocumentObject; }
    public void ChangeState(AMEdm.DWF_STATES state, string comment, object user) { document.ChangeState(state, comment, user as string); }
  }
}
