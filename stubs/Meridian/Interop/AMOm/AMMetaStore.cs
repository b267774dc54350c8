// Stand-in for the host's COM interop (not the real product): the meta-store of one stand-in vault.
using System;
using System.Collections.Generic;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  public partial class AMMetaStore : IAMMetaStore2
  {
    readonly Vault vault;

    public AMMetaStore(Vault vault)
    {
      this.vault = vault;
    }

    public AMComRef GetUIExtensionWithName(string name)
    {
      var data = vault.UIExtensions.Find(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
      if (data == null)
      {
        throw new KeyNotFoundException(name);
      }
      return new AMComRef(data);
    }

    public AMComRef StandardBehavior(string name)
    {
      var data = new VaultUIExtension { Id = vault.NewId("UX"), Name = name };
      vault.UIExtensions.Add(data);
      return new AMComRef(data);
    }
  }
}
