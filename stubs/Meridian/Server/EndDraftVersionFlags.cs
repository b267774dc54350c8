// Stand-in for the host API (not the real product): options for ending a draft version.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum EndDraftVersionFlags
  {
    dvefNoFlag,
  }
}
