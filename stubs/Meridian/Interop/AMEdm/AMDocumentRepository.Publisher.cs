// Stand-in for the host's COM interop (not the real product): the vault's repository object as the
// publishing extensions reach it: its path, server, user, explorer repository and section.
using System;
using FenveTor.InnoCielo.Interop.AMOm;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public partial class AMDocumentRepositoryClass : IAMDocumentRepository27, IPersistAMSection
  {
    public string get_Path(bool flags) => "\\\\" + System.Environment.MachineName + "\\" + Vault.Name;

    IAMServer IAMDocumentRepository10.AMServer => new AMServer(Vault);

    public string AssociatedExplorerRepositoryName => Vault.ExplorerRepositoryName;

    public IAMSection AMSection => new AMSectionClass(Vault);
  }
}
