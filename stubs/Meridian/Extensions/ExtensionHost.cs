// Stand-in for the host API (not the real product): the host client's side of an extension, made by
// stubs/MeridianClient or a test over one repository.
using System;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public partial class ExtensionHost : IBCExtensionHost
  {
    public ExtensionHost(BCRepository repository, IWin32Window owner = null)
    {
      Repository = repository;
      Owner = owner;
      Services = new BCServiceProvider(repository);
      ScriptObjects = new BCSMetadata(Services) { Host = this };
    }

    public IWin32Window Owner { get; set; }
    public IntPtr Handle => Owner?.Handle ?? IntPtr.Zero;

    public BCRepository Repository { get; private set; }
    public BCSMetadata ScriptObjects { get; private set; }
    public BCServiceProvider Services { get; private set; }
    public object CurrentObject { get; set; }
    public BCSBatchOperation BatchOperation { get { return Services.BatchOperation; } set { Services.BatchOperation = value; } }
    public BCImportDetails ImportDetails { get; set; }
    public override object UnderlyingObject => this;
  }
}
