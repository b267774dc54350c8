// Stand-in for the host client API (not the real product): options of the new-document wizard.
namespace FenveTor.InnoCielo.Meridian.Client
{
  [System.Flags]
  public enum NewDocFlags
  {
    ndfWatchSource = 1,
  }
}
