/*
 * Declares a disposable presenter contract for linking found rows to a referenced document set and
 * unlinking them. It exposes the two result presenters, the marker columns, the user's edit
 * privilege and the settable search criteria.
 */
using FenveTor.AssetManagement.UICommon;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Tags
{
    public interface ILinkManagerPresenter:IDisposable
    {
        IAsyncDocumentSetPresenter ReferencedDocumentSetPresenter { get; }
        IAsyncFragmentingDocumentSetPresenter SearchResultPresenter { get; }
        DataColumn ReferencedUnlinkableColumn { get; }
        DataColumn ReferencedJustNowLinkedColumn { get; }
        DataColumn SearchResultLinkableColumn { get; }
        bool UserIsPrivilegedToEditLinks { get; }

        List<String> GetObjectIndicationPropertyValues();
        Boolean SearchScopeIsGlobal { get; }
        String TagId4Search { get; set; }
        String Description4Search { get; set; }
        String TagType4Search { get; set; }

        /// <summary>
        /// Each action is paired with a query that takes the same row list, so a view can check a
        /// selection before calling the action.
        /// </summary>
        bool SelectionIsLinkable(IList<DataRow> foundRows);
        void Link(IList<DataRow> foundRows);

        bool UnlinkingAvailable(IList<DataRow> referencedRows);
        void UnLink(IList<DataRow> referencedRows);
        void CreateNewObject(IWin32Window hostWindow);
    }
}
