// Stand-in for the Kronodoc project-portal SOAP service (not the real product): the command that starts it.
using System;

namespace KronodocService
{
  static class Program
  {
    /// <summary>KronodocService [prefix] [data file]; the prefix defaults to http://127.0.0.1:8731/.</summary>
    static void Main(string[] args)
    {
      var prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8731/";
      var data = args.Length > 1 ? args[1] : "kronodoc.xml";
      using (new KronodocServer(prefix, data))
      {
        Console.WriteLine("Kronodoc stand-in on {0}kronodoc/ws/soap, data {1}; Ctrl+C stops it.", prefix, data);
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
      }
    }
  }
}
