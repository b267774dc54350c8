// Stand-in for the host API (not the real product): a document's workflow person changed.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class WorkflowPersonChangeEventArgs : DocumentEventArgs
  {
    public string Person { get; set; }
  }
}
