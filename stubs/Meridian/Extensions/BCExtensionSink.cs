// Stand-in for the host API (not the real product): the COM object the host creates for an extension;
// it holds the composer and raises the composer's registration events.
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  [ComVisible(true)]
  public partial class BCExtensionSink : _IAMRegisterExtension
  {
    readonly IBCExtension extension;

    public BCExtensionSink(IBCExtension extension)
    {
      this.extension = extension;
    }

    /// <summary>The composer, for the host to set its ExtensionHost and raise its events.</summary>
    public BCExtension Extension => extension.Composer;

    void _IAMRegisterExtension.RegisterExtension(AMSection section, AMComRef comRef)
    {
      var repository = new BCRepository(((AMDocumentRepositoryClass)((DAMSection)section).SectionHost).Vault);
      OnRegisterExtension(new BCComRef(repository, comRef.Data));
    }

    protected void OnRegisterExtension(BCComRef comRef)
    {
      Extension.RaiseExtensionRegister(new ExtensionRegisterEventArgs { ExtensionRef = comRef, Environment = comRef.Repository.Environment });
    }

    protected void OnUnregisterExtension(BCComRef comRef)
    {
      Extension.RaiseExtensionUnregister(new ExtensionRegisterEventArgs { ExtensionRef = comRef, Environment = comRef.Repository.Environment });
    }
  }
}
