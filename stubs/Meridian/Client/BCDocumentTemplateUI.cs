// Stand-in for the host client API (not the real product): a document template in the client; its
// local copy is the template's file next to the vault file.
using System;
using System.IO;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public partial class BCDocumentTemplateUI : IDisposable
  {
    readonly Server.BCDocumentTemplate template;

    public BCDocumentTemplateUI(Server.BCDocumentTemplate template)
    {
      this.template = template ?? throw new ArgumentNullException(nameof(template));
    }

    public string Location(CacheSyncKind sync)
    {
      var folder = Path.GetDirectoryName(template.Repository.Vault.FilePath ?? Path.GetTempPath());
      var file = Path.Combine(folder, template.Data.File);
      if (!File.Exists(file))
      {
        throw new MeridianException("The template file " + file + " is not in the vault.");
      }
      return file;
    }

    public void Dispose() { }
  }
}
