// Stand-in for the host's document viewer interop (not the real product): the flags its callers pass.
namespace FenveTor.InnoCielo.Interop.AMViewX2Ex
{
  /// <summary>How the viewer draws its background message.</summary>
  public enum BGSTRINGTYPES
  {
    BGSTR_NORMAL = 0,
    BGSTR_NOELLIPSES = 1,
  }

  /// <summary>What ShowFileEx2 does: show the file, or empty the viewer.</summary>
  public enum BCViewerStartupFlags
  {
    ShowFileEx2NoFile = 0,
    ShowFileEx2ShowFile = 1,
  }
}
