// Stand-in for the host's COM interop (not the real product): the section over one stand-in vault, as the
// administration tool (here stubs/MeridianClient or a test) hands it to a registrar.
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  public partial class AMSectionClass : DAMSection
  {
    readonly Vault vault;

    public AMSectionClass(Vault vault)
    {
      this.vault = vault;
    }

    public object MetaStore => new AMMetaStore(vault);

    public object SectionHost => new AMDocumentRepositoryClass(vault);
  }
}
