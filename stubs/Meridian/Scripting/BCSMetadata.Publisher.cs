// Stand-in for the host scripting API (not the real product): the script objects are their own COM
// object: the metadata service (IAMMetaDataService) and the vault's script metadata (named values,
// page events answered as the vault's PageEvent entries say).
using System;
using System.Linq;
using FenveTor.InnoCielo.Interop.AMAutoEx;
using FenveTor.InnoCielo.Interop.AMEdmUI;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSMetadata : DisposableObject, IAMMetaDataService, IAEMetaData10
  {
    public override object UnderlyingObject => this;

    object IAMMetaDataService.MetaData => this;

    BCSNamedProperties IAEMetaData2.NamedProperty => NamedProperties;

    /// <summary>The script's answer to the page event; null when the script has no handler for it.</summary>
    object IAEMetaData10.FirePageEvent(string eventName, int flags, ref object arguments)
    {
      return Services.Repository.Vault.PageEvents.FirstOrDefault(e => string.Equals(e.Name, eventName, StringComparison.OrdinalIgnoreCase))?.Result;
    }
  }
}
