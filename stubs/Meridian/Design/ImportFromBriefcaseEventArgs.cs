// Stand-in for the host API (not the real product): a document was imported from a briefcase.
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class ImportFromBriefcaseEventArgs : BriefcaseEventArgs
  {
    public SBriefcaseImportMode Mode { get; set; }
  }
}
