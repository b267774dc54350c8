// Stand-in for the host's COM interop (not the real product): a document or folder type of one stand-in vault.
using FenveTor.InnoCielo.Meridian;

namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public partial class AMEdmType : IAMDocumentType6, IAMFolderType
  {
    internal const string DocumentType = "DocumentType";
    internal const string FolderType = "FolderType";

    readonly Vault vault;
    readonly string kind;
    readonly string id;

    internal AMEdmType(Vault vault, string kind, string id)
    {
      this.vault = vault;
      this.kind = kind;
      this.id = id;
    }

    public IAMTableViewCollection LocalUIExtensions => new AMEdmClass(vault, kind, id).UIExtensions;

    public IAMClass AMClass => new AMEdmClass(vault, kind, id);
  }
}
