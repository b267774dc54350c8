// Stand-in for the host client API (not the real product): the services a client hands to its
// dialogs and extensions: the repository and the window that owns them.
using System;
using System.Windows.Forms;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCServiceProvider : IDisposable
  {
    public BCServiceProvider(Server.BCRepository repository) : this(repository, null, null) { }

    public BCServiceProvider(Server.BCRepository repository, BCServiceProvider parentServices, IWin32Window owner)
    {
      Repository = repository ?? throw new ArgumentNullException(nameof(repository));
      Owner = owner ?? parentServices?.Owner;
    }

    public Server.BCRepository Repository { get; private set; }

    public IWin32Window Owner { get; private set; }

    public bool IsDisposed { get; private set; }

    public void Dispose()
    {
      IsDisposed = true;
    }
  }
}
