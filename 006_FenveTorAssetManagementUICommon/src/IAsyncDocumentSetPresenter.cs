using System.Data;

namespace FenveTor.AssetManagement.UICommon
{
    /// <summary>
    /// Represents the interface thas is understood by presenter (document set item)
    /// </summary>
    public interface IAsyncDocumentSetPresenter : IDocumentSetPresenter
    {
        /// <summary>
        /// Fills a single row, letting a presenter populate rows one at a time instead of all at
        /// once through RefreshData.
        /// </summary>
        void PopulateRow(DataRow row);
    }

}
