// Stand-in for the host API (not the real product): helpers for the host's COM objects. Stand-in
// objects are plain .NET objects: a COM release only happens on real COM objects.
using System;
using System.Runtime.InteropServices;

namespace FenveTor.InnoCielo.Meridian
{
  public static partial class Utils
  {
    public static T QueryInterface<T>(this object comObject)
    {
      return (T)comObject;
    }

    public static void DisposeOrRelease(IDisposable disposable, object comObject)
    {
      disposable?.Dispose();
      if (comObject != null && Marshal.IsComObject(comObject))
      {
        Marshal.ReleaseComObject(comObject);
      }
    }

    public static IDisposable AutoDisposeOrRelease(object comObject)
    {
      return new Release(comObject);
    }

    sealed class Release : IDisposable
    {
      readonly object comObject;

      public Release(object comObject) { this.comObject = comObject; }

      public void Dispose() => DisposeOrRelease(null, comObject);
    }
  }
}
