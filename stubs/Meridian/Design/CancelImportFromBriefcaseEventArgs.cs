// Stand-in for the host API (not the real product): before a document is imported from a briefcase.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelImportFromBriefcaseEventArgs : ImportFromBriefcaseEventArgs
  {
    public bool Cancel { get; set; }
  }
}
