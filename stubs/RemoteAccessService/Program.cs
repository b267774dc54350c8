// Stand-in for the ALLALIO remote-access web service of a site (not the real product): the command that starts it.
using System;
using System.Reflection;

namespace RemoteAccessService
{
  static class Program
  {
    /// <summary>RemoteAccessService prefix vault.xml [FenveTor.dll]: serves the site of the vault; the vault
    /// scripts need the site's extension assembly, loaded from the path given.</summary>
    static void Main(string[] args)
    {
      if (args.Length < 2)
      {
        Console.Error.WriteLine("usage: RemoteAccessService http://127.0.0.1:8732/ALLALIORemoteAccess/ site.xml [FenveTor.dll]");
        Environment.Exit(2);
      }
      if (args.Length > 2)
      {
        Assembly.LoadFrom(args[2]);
      }
      using (new RemoteAccessServer(args[0], args[1]))
      {
        Console.WriteLine("Remote-access stand-in on {0} for {1}; Ctrl+C stops it.", args[0], args[1]);
        System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
      }
    }
  }
}
