using System;

namespace FenveTor.AssetManagement.UICommon
{
    /// <summary>
    /// A presenter that fetches documents in fragments and fills the fetched rows one at a time.
    /// </summary>
    public interface IAsyncFragmentingDocumentSetPresenter : IFragmentingDocumentSetPresenter, IAsyncDocumentSetPresenter, IDisposable
    {
    }
}
