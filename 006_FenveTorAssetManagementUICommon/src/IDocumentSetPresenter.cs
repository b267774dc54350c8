using System.Data;

namespace FenveTor.AssetManagement.UICommon
{
    /// <summary>
    /// Represents the interface thas is understood by presenter (document set item)
    /// </summary>
    public interface IDocumentSetPresenter
    {
        /// <summary>
        /// The table that screens bind to and that RefreshData reloads.
        /// </summary>
        DataTable Data { get; }

        void RefreshData();

        /// <summary>
        /// Turns additional filtering on or off for the data set.
        /// </summary>
        void SetAdditionalFiltering(bool useAF);

        /// <summary>
        /// Gets document id for given row
        /// </summary>
        /// <param name="row">Row of the table</param>
        /// <returns>Document ID in the form "docID.revID"</returns>
        string GetDocumentIdForRow(DataRow row);
    }
}
