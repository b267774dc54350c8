using System;
using System.Collections.Generic;
using System.Data;
using FenveTor.AssetManagement.UICommon;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    /// <summary>
    /// What ManageWhereUsedForm asks of its presenter: the documents linked to the current tag, a
    /// search for documents to link, and linking and unlinking them. Disposable: the owner disposes
    /// it when the link manager closes.
    /// </summary>
    public interface ILinkManagerPresenter : IDisposable
    {
        IAsyncDocumentSetPresenter ReferencedDocumentSetPresenter { get; }
        IAsyncFragmentingDocumentSetPresenter SearchResultPresenter { get; }

        DataColumn ReferencedUnlinkableColumn { get; }
        DataColumn ReferencedJustNowLinkedColumn { get; }
        DataColumn SearchResultLinkableColumn { get; }
        bool UserIsPrivilegedToEditLinks { get; }

        /// <summary>
        /// The display names of the document types to search, "*" (all types) first.
        /// </summary>
        List<string> GetDocumentTypeValues();
        bool SearchScopeIsGlobal { get; }
        string DocumentName4Search { get; set; }
        string Description4Search { get; set; }
        string DocumentTypeDisplayName4Search { get; set; }

        bool SelectionIsLinkable(IList<DataRow> foundRows);
        void Link(IList<DataRow> foundRows);

        bool UnlinkingAvailable(IList<DataRow> referencedRows);
        void UnLink(IList<DataRow> referencedRows);
    }
}
