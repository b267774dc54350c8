// Stand-in for the host's scripting API (not the real product): the briefcase being written or read, with
// the properties the transfer put on it.
using System;
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSBriefcase : IDisposable
  {
    public BCSBriefcase(string path)
    {
      Path = path;
    }

    /// <summary>The briefcase file.</summary>
    public string Path { get; private set; }

    /// <summary>Briefcase properties by name; an unset one is Nothing.</summary>
    public BriefcaseProperties Properties { get; } = new BriefcaseProperties();

    public void Dispose() { }

    public class BriefcaseProperties
    {
      readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

      public object this[string name]
      {
        get { return values.TryGetValue(name, out var v) ? v : null; }
        set { values[name] = value; }
      }
    }
  }
}
