// Stand-in for the host API (not the real product): flags for loading and saving property values (the stand-in reads and writes the same way for each).
namespace FenveTor.InnoCielo.Meridian.Server
{
  [System.Flags]
  public enum PropertyDefFlags
  {
    PPD_ONLYLOCAL = 1,
    ScriptData = 2,
    NameAsLabel = 4,
    AttrDefWriteable = 8,
    Indexable = 16,
    WithLock = 32,
  }
}
