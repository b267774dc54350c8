// Stand-in for the host API (not the real product): traces the COM objects handed out; the stand-in
// hands out none.
using System;

namespace FenveTor.InnoCielo.Meridian
{
  public partial class ComTracer : IComTracer, IDisposable
  {
    public void Dispose() { }
  }
}
