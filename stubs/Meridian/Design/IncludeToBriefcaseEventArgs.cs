// Stand-in for the host API (not the real product): a document was included in a briefcase.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class IncludeToBriefcaseEventArgs : BriefcaseEventArgs
  {
  }
}
