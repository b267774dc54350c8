// Stand-in for the host API (not the real product): a cloned repository's transaction over the shared
// vault: Rollback drops the changes made since the clone (or the last Commit); Refresh has nothing to
// re-read, the stand-in shows the vault as it is.
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    string snapshot;

    public void Rollback()
    {
      if (snapshot != null)
      {
        var old = (Vault)new XmlSerializer(typeof(Vault)).Deserialize(new StringReader(snapshot));
        foreach (var field in typeof(Vault).GetFields().Where(f => !f.IsInitOnly && !f.IsStatic && f.Name != nameof(Vault.FilePath)))
        {
          field.SetValue(Vault, field.GetValue(old));
        }
        snapshot = null;
      }
    }

    static string Snapshot(Vault vault)
    {
      var writer = new StringWriter();
      new XmlSerializer(typeof(Vault)).Serialize(writer, vault);
      return writer.ToString();
    }

    public void Refresh() { }
  }
}
