// Stand-in for the host's COM object model (not the real product): the dialog that picks a folder of the
// selected vault; the list shows the folders by path, the root first.
using System.Collections.Generic;
using System.Linq;
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMVault;

namespace FenveTor.InnoCielo.Interop.AMOmlUI
{
  public class AMObjectBrowserClass : IAMObjectBrowser2
  {
    IAmVaultLink vault;

    public object SelectedVault { set { vault = (IAmVaultLink)value; } }

    public string SelectedItemID { get; private set; }

    public void SetSelectedItemID(string id)
    {
      SelectedItemID = id;
    }

    public void SelectObjectDlgEx(AMOB_DLGTYPES type, int parentWindow, object services)
    {
      var repository = (AMDocumentRepositoryClass)vault.CreateVault(null);
      var ids = new List<string> { AMFolderObject.RootId };
      ids.AddRange(repository.Vault.Folders.Select(f => f.Id));
      var paths = ids.Select(repository.IDToPath).ToArray();
      var sorted = Enumerable.Range(0, ids.Count).OrderBy(i => paths[i], System.StringComparer.OrdinalIgnoreCase).ToArray();
      var index = StandInPicker.Pick("Select Folder", sorted.Select(i => paths[i]).ToArray(), System.Math.Max(0, System.Array.IndexOf(sorted, ids.IndexOf(SelectedItemID))));
      SelectedItemID = index < 0 ? null : ids[sorted[index]];
    }
  }
}
