// Stand-in for the host API (not the real product): dropping the changes made since the last commit.
// The stand-in changes the vault at once and a commit writes it to its file, so a rollback reads the
// vault back from its file.
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCRepository
  {
    public void Rollback()
    {
      if (Vault.FilePath == null)
      {
        return;
      }
      var saved = Vault.Load(Vault.FilePath);
      foreach (var field in typeof(Vault).GetFields().Where(f => !f.IsInitOnly && !f.IsStatic))
      {
        field.SetValue(Vault, field.GetValue(saved));
      }
    }
  }
}
