// Stand-in for the host API (not the real product): how a document is imported from a briefcase.
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public enum SBriefcaseImportMode
  {
    Auto = 0,
    DontCheckIn = 1,
    Force = 2,
  }
}
