// Stand-in for the host API (not the real product): the base of the host's .NET wrappers around its COM
// objects.
using System;

namespace FenveTor.InnoCielo.Meridian
{
  public abstract partial class DisposableObject : IDisposable
  {
    /// <summary>The COM object the wrapper stands for.</summary>
    public abstract object UnderlyingObject { get; }

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }
}
