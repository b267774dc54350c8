// Stand-in for the host API (not the real product): the client services of one repository.
using System;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCServiceProvider : IDisposable
  {
    public BCServiceProvider(BCRepository repository)
    {
      Repository = repository;
    }

    public BCRepository Repository { get; private set; }

    public void Dispose() { }
  }
}
