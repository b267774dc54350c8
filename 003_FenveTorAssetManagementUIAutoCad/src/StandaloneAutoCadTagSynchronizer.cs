/*
 * Builds a tag-synchronization form around a presenter created by CreateStandaloneInstance for the
 * given document and explorer. The form can be shown modeless, hidden or shown modally. Disposal
 * releases the presenter and then the form.
 */
using System;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  public class StandaloneAutoCadTagSynchronizer : IDisposable
  {
    private AutoCadTagSyncPresenter formPresenter;
    private AutoCadTagSyncForm form;

    private bool Disposed
    {
      get;
      set;
    }

    public StandaloneAutoCadTagSynchronizer(string documentPath, IDocumentExplorer documentExplorer)
    {
      // Only the path is checked here; documentExplorer goes to the presenter factory as given.
      if (string.IsNullOrEmpty(documentPath))
      {
        throw new ArgumentException("documentPath");
      }

      this.formPresenter =
        AutoCadTagSyncPresenter.CreateStandaloneInstance(documentPath, documentExplorer);

      this.form = new AutoCadTagSyncForm(formPresenter);
    }

    #region IDisposable
    void IDisposable.Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// Disposing releases the presenter and the form; calling it again does nothing.
    /// </summary>
    private void Dispose(bool disposing)
    {
      if (!Disposed)
      {
        if (disposing)
        {
          ((IDisposable)this.formPresenter).Dispose();
          // The form was built around this presenter and is disposed after it.
          this.form.Dispose();
        }

        Disposed = true;
      }
    }
    #endregion

    #region API
    public void Show(IWin32Window owner)
    {
      this.form.Show(owner);
    }

    public void Hide()
    {
      this.form.Hide();
    }

    /// <summary>
    /// Blocks until the form closes and returns its dialog result, whereas Show returns at once.
    /// </summary>
    public DialogResult ShowDialog(IWin32Window owner)
    {
      return this.form.ShowDialog(owner);
    }
    #endregion
  }
}
