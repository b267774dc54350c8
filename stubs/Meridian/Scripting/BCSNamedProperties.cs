// Stand-in for the host scripting API (not the real product): named values kept in the vault's
// script metadata; a value never set reads as null, and setting null removes it.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSNamedProperties
  {
    readonly Vault vault;

    internal BCSNamedProperties(Vault vault)
    {
      this.vault = vault;
    }

    public object this[string name]
    {
      get { return vault.NamedProperties.FirstOrDefault(p => p.Name == name)?.Value; }
      set
      {
        vault.NamedProperties.RemoveAll(p => p.Name == name);
        if (value != null)
        {
          vault.NamedProperties.Add(new VaultProperty { Name = name, Value = value.ToString() });
        }
      }
    }
  }
}
