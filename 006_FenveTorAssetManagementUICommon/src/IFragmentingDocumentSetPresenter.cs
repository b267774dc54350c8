namespace FenveTor.AssetManagement.UICommon
{
    /// <summary>
    /// This interface\abstract class should by used by presenters fertching docuemnts in fragments
    /// </summary>
    public interface IFragmentingDocumentSetPresenter : IDocumentSetPresenter
    {
        /// <summary>
        /// Fetches the next fragment of documents.
        /// Docuemnts to be fetched should be controlled\calculated by fetcher itselft.
        /// </summary>
        void FetchNext();

        /// <summary>
        /// Number of documents requested per FetchNext call.
        /// </summary>
        int FetchSize { get; }

        /// <summary>
        /// Becomes true once no further fragments remain, so FetchNext should stop being called.
        /// </summary>
        bool AllFetched { get; }
    }
}
