// Stand-in for the host API (not the real product): the templates of a document type.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocumentType
  {
    public BCCollection<BCDocumentTemplate> DocumentTemplates =>
      new BCCollection<BCDocumentTemplate>(Repository.Vault.DocumentTemplates.Where(t => t.DocumentType == ID || t.DocumentType == Name)
        .Select(t => new BCDocumentTemplate(Repository, t)), t => t.ID);

    public BCDocumentTemplate GetDocumentTemplate(string id)
    {
      return DocumentTemplates[id];
    }
  }

  public partial class BCDocumentTemplate : BCObject
  {
    internal readonly VaultTemplate Data;

    public BCDocumentTemplate(BCRepository repository, VaultTemplate data) : base(repository) { Data = data; }

    public string ID => Data.Id;
    public string DisplayName => Data.Name ?? Data.Id;
  }
}
