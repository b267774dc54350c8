// Stand-in for the host client API (not the real product): the provider as its COM object: it serves
// the metadata service and, while a command runs over a batch, the batch operation.
using System;
using FenveTor.InnoCielo.Interop.AMAutoSO;
using FenveTor.InnoCielo.Interop.AMEdmUI;
using FenveTor.InnoCielo.Interop.AMUI;
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCServiceProvider : DAMServiceProvider
  {
    public object UnderlyingObject => this;

    /// <summary>The batch operation the current command runs in; null outside a batch.</summary>
    public BCSBatchOperation BatchOperation { get; set; }

    public object get_Service(string serviceId)
    {
      if (serviceId == typeof(IAMMetaDataService).GUID.ToString("B"))
      {
        return new BCSMetadata(this);
      }
      if (serviceId == typeof(IASBatchOperation).GUID.ToString("B") && BatchOperation != null)
      {
        return BatchOperation;
      }
      throw new InvalidCastException("The host does not serve " + serviceId + ".");
    }
  }
}
