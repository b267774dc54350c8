namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    using System;
    using System.Collections.Generic;
    using System.Data;

    using FenveTor.AssetManagement.UICommon;

    /// <summary>
    /// Disposable, so whoever obtains it should dispose it when the link manager closes.
    /// </summary>
    public interface ILinkManagerPresenter : IDisposable
    {
        IAsyncDocumentSetPresenter ReferencedDocumentSetPresenter { get; }

        IAsyncFragmentingDocumentSetPresenter SearchResultPresenter { get; }

        DataColumn ReferenceDirectionColumn { get; }

        DataColumn ReferencedUnlinkableColumn { get; }

        DataColumn ReferencedJustNowLinkedColumn { get; }

        bool UserHasEditPrivilege { get; }

        /// <summary>
        /// Gets a list of "properties" that we wish to show as the first property in our 'list' of "Linked Objects".
        /// </summary>
        /// <returns>
        /// A list of "properties" that we wish to show as the first property in our 'list' of "Linked Objects".
        /// </returns>
        List<string> GetObjectIndicationPropertyValues();

        bool SearchScopeIsGlobal { get; }

        string tagId4Search { get; set; }

        string description4Search { get; set; }

        string tagType4Search { get; set; }

        /// <param name="incoming">
        /// Вернуть true, если выбранные результаты могут быть добавлены в качестве входящих; false в противном случае.
        /// </param>
        /// <param name="outgoing">
        /// Вернуть true, если выбранные результаты могут быть добавлены в качестве исходящих; false в противном случае.
        /// </param>
        void LinkingAvailability(IList<DataRow> foundRows, out bool incoming, out bool outgoing);

        /// <summary>
        /// asIncoming picks the direction, true for incoming and false for outgoing, and should be
        /// one that LinkingAvailability allowed.
        /// </summary>
        void Link(IList<DataRow> foundRows, bool asIncoming);

        /// <summary>
        /// Check this before calling UnLink on rows taken from the referenced set.
        /// </summary>
        bool UnlinkingAvailable(IList<DataRow> referencedRows);

        void UnLink(IList<DataRow> referencedRows);
    }
}
