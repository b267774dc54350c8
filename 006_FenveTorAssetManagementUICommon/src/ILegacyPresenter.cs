using System;
using System.Data;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UICommon
{
    /// <summary>
    /// Interface provides methods and properties that should be provided by presenter
    /// (aka legacy UI extension).
    /// </summary>
    public interface ILegacyPresenter
    {
        /// <summary>
        /// The document whose references this presenter lists and edits.
        /// </summary>
        BCDocument ReferencesHolder { get; }

        DataTable GetReferencedDocuments();

        event EventHandler ReferencedDocumentsChanged;

        /// <summary>
        /// Raises ReferencedDocumentsChanged so listeners can reload the referenced documents.
        /// </summary>
        void OnReferencedDocumentsChanged();

        /// <summary>
        /// The caller window is passed through as the owner of the editor dialog.
        /// </summary>
        void ShowDocumentPropertiesEditor(string documentId, bool readonlyMode, IWin32Window caller);

        void SendReportToExcel(DataTable dt, string headerText);
    }
}
