// Stand-in for the CAD program (not the real product): the calls asked of the program (zoom to an
// object, update the hotspots of a drawing) are only recorded, one line each, e.g. "Zoom P-101.dwg 1A0".
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public static class CadCalls
  {
    static readonly List<string> calls = new List<string>();

    public static void Record(string call)
    {
      lock (calls)
      {
        calls.Add(call);
      }
    }

    public static string[] Recorded
    {
      get
      {
        lock (calls)
        {
          return calls.ToArray();
        }
      }
    }
  }
}
