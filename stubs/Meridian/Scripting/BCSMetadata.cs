// Stand-in for the host API (not the real product): the script objects of the host client. The
// extension host hands out the instance that knows it (Host) and so its current object.
using System;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata : IDisposable
  {
    public BCSMetadata(BCServiceProvider services)
    {
      Services = services;
    }

    internal BCServiceProvider Services { get; private set; }

    internal IBCExtensionHost Host { get; set; }

    public void Dispose() { }
  }
}
