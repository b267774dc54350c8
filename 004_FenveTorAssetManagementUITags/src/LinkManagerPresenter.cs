/*
 * Lets a user view, search for, link and unlink tag documents for one current document, holding a
 * private clone of the repository for the whole session. The constructor builds two presenters:
 * one lists the documents already referenced, the other runs searches whose parameters come from
 * ProvideSearchParameters. Each adds hidden status columns that delayed row processors fill per
 * row. Link, UnLink and CreateNewObject change references through a DocumentLinkManager, commit
 * the cloned repository, then call Reinitialize so every repository-bound object is fetched again
 * before the referenced list refreshes. Ids linked or created in this session are kept so new rows
 * can be flagged as just linked.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.AssetManagement.Settings.Environment;
using System.Windows.Forms;
using JetBrains.Annotations;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags {
    public class LinkManagerPresenter : ILinkManagerPresenter, IDisposable {
        /// <summary>
        /// Pseudo tag type meaning "any type". GetObjectIndicationPropertyValues puts it first in
        /// the list, and ProvideSearchParameters turns it into a null type filter.
        /// </summary>
        const string AllObjectTypesMark = "*";

        const string NewTagDocumentName = @"tag.tag";        
        const string NewTagDocumentSubmitComment = "Automatically submitted.";

        /// <summary>
        /// Names of the hidden status columns added to the two presenters' tables;
        /// PopulationCompleted is used by both tables.
        /// </summary>
        const string LinkableColumnName = "Linkable";
        const string UnlinkableColumnName = "Unlinkable";
        const string JustNowLinkedColumnName = "JustNowLinked";
        const string PopulationCompletedColumnName = "PopulationCompleted";

        readonly EnvironmentSet settings;
        readonly string currentDocumentId;

        readonly BCRepository repository;

        BCDocument currentDocument;

        BCDocumentType tagDocumentType;
        BCDocRefType docRefType;
        BCCollection<BCPropertyDef> navigationViewPropertyDefs;

        /// <summary>
        /// Distinct values of the configured object indication property. Stays null when no tag
        /// settings or no such property are configured; GetObjectIndicationPropertyValues treats
        /// null as empty.
        /// </summary>
        readonly HashSet<string> objectIndicationPropertyValues;

        /// <summary>
        /// Holds only the tag document type; Reinitialize disposes its entries and puts the new tag
        /// type in.
        /// </summary>
        readonly List<BCDocumentType> includedDocumentTypes = new List<BCDocumentType>();

        /// <summary>
        /// Set per referenced row by DelayedReferencedRowProcessor. Its column error, not its
        /// value, is what UnlinkingAvailable checks.
        /// </summary>
        readonly DataColumn referencedUnlinkableColumn = new DataColumn(UnlinkableColumnName, typeof(bool));
        readonly DataColumn referencedJustNowLinkedColumn = new DataColumn(JustNowLinkedColumnName, typeof(bool));
        readonly DataColumn referencedPopulationCompletedColumn = new DataColumn(PopulationCompletedColumnName, typeof(bool));

        readonly LinkManagerReferencedDocumentsPresenter referencedDocumentSetPresenter;

        /// <summary>
        /// Never given a value; a search row counts as not linkable when DelayedFoundRowProcessor
        /// puts a column error on this column.
        /// </summary>
        readonly DataColumn foundLinkableColumn = new DataColumn(LinkableColumnName, typeof(string));
        readonly DataColumn foundPopulationCompletedColumn = new DataColumn(PopulationCompletedColumnName, typeof(bool));
        readonly LinkManagerStandaloneSearchResultPresenter searchResultPresenter;

        DocumentLinkManager documentLinkManager;

        readonly bool searchScopeIsGlobal;

        readonly bool referencesIsIncoming;

        readonly bool userHasPrivilegeToEditLinks;

        readonly IWin32Window ownerWin;

        /// <summary>
        /// Ids linked or created during this session. NewRowPostProcessor uses them to fill
        /// JustNowLinked, and a successful unlink removes the id again.
        /// </summary>
        readonly List<string> newlyLinkedDocumentIds = new List<string>();

        /// <summary>
        /// Fails fast: it throws ArgumentNullException for null inputs and AssetManagementException
        /// when the settings do not resolve a tag reference type, a tag document type or navigation
        /// view properties.
        /// </summary>
        public LinkManagerPresenter([NotNull]BCRepository repository, [NotNull]EnvironmentSet settings, [NotNull]BCDocument currentDocument,IWin32Window owner) {
            if(repository == null) {
                throw new ArgumentNullException("repository");
            }
            if(settings == null) {
                throw new ArgumentNullException("settings");
            }
            if(currentDocument == null) {
                throw new ArgumentNullException("currentDocument");
            }
            ownerWin = owner;
            this.settings = settings;
            currentDocumentId = currentDocument.ID;
            // Works on a clone so that the commits, rollbacks and refreshes here act on this
            // presenter's own copy. The current document is then fetched again by id from that
            // clone, so everything below is bound to it.
            this.repository = repository.Clone();
            this.currentDocument = (BCDocument)this.repository.GetFSObject(this.currentDocumentId);


            docRefType = Utilities.GetTagReferenceType(this.settings,this.repository.Environment);
            if(docRefType == null) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_ReferenceTypeIsNotDefined);
            }
            tagDocumentType = Utilities.GetTagDocumentType(this.settings,this.repository.Environment);
            if(tagDocumentType == null) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);
            }
            navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(this.settings,true, this.repository.Environment);
            if(navigationViewPropertyDefs == null) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_NavigationViewIsNotDefined);
            }
            // Fetched a second time rather than reusing tagDocumentType, so this list owns its own
            // instance and disposes it apart from the field.
            includedDocumentTypes.Add(Utilities.GetTagDocumentType(this.settings, this.repository.Environment));

            // Link direction used when linking and when checking whether a result is linkable; it
            // is false when no reference settings exist.
            referencesIsIncoming = (settings.referenceSet!= null)?settings.referenceSet.refenceIsIncomingForDocument.GetValueOrDefault():false;

            userHasPrivilegeToEditLinks = Utilities.IsUserPrivilegedToManageDocumentLinks(currentDocument);

            documentLinkManager = new DocumentLinkManager(this.repository, this.currentDocument, docRefType, null, ownerWin);


            referencedDocumentSetPresenter = new LinkManagerReferencedDocumentsPresenter(
                 this.settings,
                this.repository,
                this.currentDocument,
                tagDocumentType,
                docRefType,
                navigationViewPropertyDefs,
                includedDocumentTypes,
                false);

            // Extra columns carry a Hidden extended property and go into the presenter's table
            // before the first RefreshData, so every fetched row already has them when the post
            // processor and the delayed processor run.
            referencedUnlinkableColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)referencedDocumentSetPresenter).Data.Columns.Add(referencedUnlinkableColumn);

            referencedJustNowLinkedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)referencedDocumentSetPresenter).Data.Columns.Add(referencedJustNowLinkedColumn);

            referencedPopulationCompletedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)referencedDocumentSetPresenter).Data.Columns.Add(referencedPopulationCompletedColumn);

            ((IDocumentSetPresenter)referencedDocumentSetPresenter).Data.AcceptChanges();

            // NewRowPostProcessor runs as each row arrives; DelayedReferencedRowProcessor runs
            // later to fill the slower unlink checks.
            referencedDocumentSetPresenter.NewRowPostProcessor = NewRowPostProcessor;
            referencedDocumentSetPresenter.DelayedRowProcessor = DelayedReferencedRowProcessor;

            ((IDocumentSetPresenter)referencedDocumentSetPresenter).RefreshData();


            // ProvideSearchParameters is called back on each search so that the current filters
            // and the list of documents to exclude are read at that moment.
            searchResultPresenter = new LinkManagerStandaloneSearchResultPresenter(this.currentDocument.Name, this.settings, ProvideSearchParameters, 
                this.repository, tagDocumentType, includedDocumentTypes, docRefType, true);

            foundLinkableColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)searchResultPresenter).Data.Columns.Add(foundLinkableColumn);
            foundPopulationCompletedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)searchResultPresenter).Data.Columns.Add(foundPopulationCompletedColumn);

            ((IDocumentSetPresenter)searchResultPresenter).Data.AcceptChanges();
            searchResultPresenter.DelayedRowProcessor = DelayedFoundRowProcessor;


            searchScopeIsGlobal = (settings.tagSet!=null)?settings.tagSet.globalSearchScope.GetValueOrDefault(): false;

            // The value list is read only when tag settings name an object indication property; a
            // missing property definition gives an empty set.
            if((this.settings.tagSet!=null)&&(!MeridianObjectId.IsNullOrEmpty(this.settings.tagSet.objectIndicationProperty))) {

                using(BCPropertyDef objectIndicationPropDef = Utilities.GetPropertyDefByName(this.settings.tagSet.objectIndicationProperty, this.repository.Environment)) {
                    if(objectIndicationPropDef != null) {
                        objectIndicationPropertyValues = new HashSet<string>(Utilities.GetDistinctPropertyValues(objectIndicationPropDef));
                    }
                }
                if(objectIndicationPropertyValues == null) {
                    objectIndicationPropertyValues = new HashSet<string>();
                }
            }
        }

        /// <summary>
        /// Finalizer path: Dispose(false) only sets the flag and leaves managed objects alone.
        /// </summary>
        ~LinkManagerPresenter() {
            Dispose(false);
        }

        protected bool Disposed {
            get;
            private set;
        }

        void IDisposable.Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// On explicit disposal it commits outstanding changes and ignores any failure from that.
        /// It then disposes the child presenters, the link manager and the repository-bound
        /// objects, and the repository itself last. The IsDisposed checks stop instances that are
        /// shared or already released from being disposed twice.
        /// </summary>
        protected virtual void Dispose(bool disposing) {
            if(!Disposed) {
                if(disposing && !repository.IsDisposed) {
                    try {
                        repository.Commit();
                    }
                    catch { }

                    if(referencedDocumentSetPresenter != null) {
                        ((IDisposable)referencedDocumentSetPresenter).Dispose();
                    }
                    if(searchResultPresenter != null) {
                        ((IDisposable)searchResultPresenter).Dispose();
                    }
                    if(documentLinkManager != null) {
                        ((IDisposable)documentLinkManager).Dispose();
                    }
                    if((tagDocumentType != null) && !tagDocumentType.IsDisposed) {
                        tagDocumentType.Dispose();
                    }
                    if((docRefType != null) && !docRefType.IsDisposed) {
                        docRefType.Dispose();
                    }
                    if((navigationViewPropertyDefs != null) && !navigationViewPropertyDefs.IsDisposed) {
                        navigationViewPropertyDefs.Dispose();
                    }
                    foreach(var docType in includedDocumentTypes) {
                        if((docType != null) && !docType.IsDisposed) {
                            docType.Dispose();
                        }
                    }
                    if((currentDocument != null) && !currentDocument.IsDisposed) {
                        currentDocument.Dispose();
                    }

                    repository.Dispose();
                }
                Disposed = true;
            }
        }

        IAsyncDocumentSetPresenter ILinkManagerPresenter.ReferencedDocumentSetPresenter {
            get {
                return referencedDocumentSetPresenter;
            }
        }

        IAsyncFragmentingDocumentSetPresenter ILinkManagerPresenter.SearchResultPresenter {
            get {
                return searchResultPresenter;
            }
        }

        DataColumn ILinkManagerPresenter.ReferencedUnlinkableColumn {
            get {
                return referencedUnlinkableColumn;
            }
        }

        DataColumn ILinkManagerPresenter.ReferencedJustNowLinkedColumn {
            get {
                return referencedJustNowLinkedColumn;
            }
        }

        DataColumn ILinkManagerPresenter.SearchResultLinkableColumn {
            get {
                return foundLinkableColumn;
            }
        }

        /// <summary>
        /// Returns a sorted copy with the "*" mark at the front. For example {"b", "*", "A"}
        /// becomes "*", "A", "b"; a null or empty set gives just "*". The mark is removed before
        /// sorting so it appears only once and always first.
        /// </summary>
        List<string> ILinkManagerPresenter.GetObjectIndicationPropertyValues() {
            var resultList = new List<string>(objectIndicationPropertyValues ?? new HashSet<string>());
            if(resultList.Contains(AllObjectTypesMark)) {
                resultList.Remove(AllObjectTypesMark);
            }
            resultList.Sort(StringComparer.OrdinalIgnoreCase);
            resultList.Insert(0, AllObjectTypesMark);
            return resultList;
        }

        bool ILinkManagerPresenter.SearchScopeIsGlobal {
            get {
                return searchScopeIsGlobal;
            }
        }

        /// <summary>
        /// Search filters set by the view and read by ProvideSearchParameters when a search starts.
        /// </summary>
        string ILinkManagerPresenter.TagId4Search { get; set; }

        string ILinkManagerPresenter.Description4Search { get; set; }

        string ILinkManagerPresenter.TagType4Search { get; set; }

        bool ILinkManagerPresenter.UserIsPrivilegedToEditLinks {
            get {
                return userHasPrivilegeToEditLinks;
            }
        }

        /// <summary>
        /// A selection is linkable only when no row has an error on the Linkable column. A RowError
        /// set by a failed Link does not block a later try.
        /// </summary>
        bool ILinkManagerPresenter.SelectionIsLinkable(IList<DataRow> foundRows) {
            foreach(DataRow row in foundRows) {
                if(row.HasErrors && !String.IsNullOrEmpty(row.GetColumnError(foundLinkableColumn))) {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Links each selected result in order. A success removes the row from the result table so
        /// it cannot be linked twice. A failure leaves the row and shows the manager's message as
        /// its RowError. Committing and reinitializing happen only if the loop finishes; the
        /// finally block refreshes the referenced list even when an exception escapes.
        /// </summary>
        void ILinkManagerPresenter.Link(IList<DataRow> foundRows) {
            try {
                DataTable table = ((IDocumentSetPresenter)searchResultPresenter).Data;
                try {
                    foreach(DataRow row in foundRows) {
                        string docId = ((IDocumentSetPresenter)searchResultPresenter).GetDocumentIdForRow(row);
                        string errorMessage;
                        if(documentLinkManager.Link(docId, referencesIsIncoming, out errorMessage)) {
                            newlyLinkedDocumentIds.Add(docId);
                            table.Rows.Remove(row);
                        }
                        else {
                            row.RowError = errorMessage;
                        }
                    }                                        
                }
                finally {
                    // Accepts the removals and row errors so the table holds no pending changes,
                    // even when linking throws partway through.
                    table.AcceptChanges();                    
                }                                
 
                repository.Commit();

                // The commit may leave cached repository objects out of date, so they are all
                // fetched again before the refresh below.
                Reinitialize();
            }
            finally {
                repository.Refresh();
                ((IDocumentSetPresenter)referencedDocumentSetPresenter).RefreshData();
            }
        }

        /// <summary>
        /// Mirror of SelectionIsLinkable: any selected row whose Unlinkable column has an error
        /// disables unlinking.
        /// </summary>
        bool ILinkManagerPresenter.UnlinkingAvailable(IList<DataRow> referencedRows) {
            foreach(DataRow row in referencedRows) {
                if(!String.IsNullOrEmpty(row.GetColumnError(referencedUnlinkableColumn))) {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Sorts the selected rows by reference direction, then unlinks incoming ones before
        /// outgoing ones in portions. Every portion is committed and followed by Reinitialize.
        /// Errors for each id are gathered and then attached to the rows that come back in the
        /// refreshed list.
        /// </summary>
        void ILinkManagerPresenter.UnLink(IList<DataRow> referencedRows) {
            // The hash set drops duplicate rows, so each document id is handled once.
            var importantRows = new HashSet<DataRow>(referencedRows);

            var incomingReferenceIds = new List<string>();
            var outgoingReferenceIds = new List<string>();
            var rowById = new Dictionary<string, DataRow>(importantRows.Count, StringComparer.Ordinal);
            var idToUnlinkException = new Dictionary<string, Exception>(importantRows.Count, StringComparer.Ordinal);
            foreach(DataRow row in importantRows) {
                string docId = ((IDocumentSetPresenter)referencedDocumentSetPresenter).GetDocumentIdForRow(row);
                (("Out".Equals(row[referencedDocumentSetPresenter.ReferenceDirectionColumn].ToString(), StringComparison.Ordinal)) ? outgoingReferenceIds : incomingReferenceIds).Add(docId);
                rowById[docId] = row;
            }

            // Commits and rebuilds first so the link manager starts from fresh objects.
            repository.Commit();
            Reinitialize();
            try {
                // Portion size for unlinking. For 70 ids GetRange takes 0–29, then 30–59, then
                // 60–69: the count is 30 while index + 30 is below the total, and otherwise the
                // remainder (70 − 60 = 10).
                int portionSize = 30;
                if(incomingReferenceIds.Count > 0) {
                    int index = 0;
                    while(index < incomingReferenceIds.Count) {
                        IList<string> portion = incomingReferenceIds.GetRange(index, index + portionSize < incomingReferenceIds.Count ? portionSize : incomingReferenceIds.Count - index);

                        IEnumerator<string> idEtor = portion.GetEnumerator();
                        // Unlink yields one exception slot per id in the same order, with null
                        // meaning success. The two enumerators go forward together and stop at the
                        // shorter one.
                        IEnumerator<Exception> exEtor = documentLinkManager.Unlink(portion, true, true).GetEnumerator();
                        while(idEtor.MoveNext() && exEtor.MoveNext()) {
                            DataRow row = rowById[idEtor.Current];
                            Exception exceptionWasRaisedDuringUnlinking = exEtor.Current;
                            idToUnlinkException[idEtor.Current] = exceptionWasRaisedDuringUnlinking;

                            // An id that unlinked successfully is no longer "just linked", so it
                            // leaves the session list.
                            if((exceptionWasRaisedDuringUnlinking == null) && newlyLinkedDocumentIds.Contains(idEtor.Current)) {
                                newlyLinkedDocumentIds.Remove(idEtor.Current);
                            }
                        }
                        repository.Commit();
                        // The link manager is rebuilt after each portion, so the next Unlink call
                        // works on objects fetched after the last commit.
                        Reinitialize();
                        index += portionSize;
                    }
                }

                // Same portioning as above; the false argument selects the outgoing direction.
                if(outgoingReferenceIds.Count > 0) {
                    int index = 0;
                    while(index < outgoingReferenceIds.Count) {
                        IList<string> portion = outgoingReferenceIds.GetRange(index, index + portionSize < outgoingReferenceIds.Count ? portionSize : outgoingReferenceIds.Count - index);

                        IEnumerator<string> idEtor = portion.GetEnumerator();
                        IEnumerator<Exception> exEtor = documentLinkManager.Unlink(portion, false, true).GetEnumerator();
                        while(idEtor.MoveNext() && exEtor.MoveNext()) {
                            DataRow row = rowById[idEtor.Current];
                            Exception exceptionWasRaisedDuringUnlinking = exEtor.Current;
                            idToUnlinkException[idEtor.Current] = exceptionWasRaisedDuringUnlinking;

                            if((exceptionWasRaisedDuringUnlinking == null) && newlyLinkedDocumentIds.Contains(idEtor.Current)) {
                                newlyLinkedDocumentIds.Remove(idEtor.Current);
                            }
                        }
                        repository.Commit();
                        Reinitialize();
                        index += portionSize;
                    }
                }
            }
            finally {                
                DataTable table = ((IDocumentSetPresenter)referencedDocumentSetPresenter).Data;
                try {
                    // While the referenced list refreshes, each row added for an id that went
                    // through unlinking gets a message built from the exception recorded for that
                    // id as its RowError.
                    DataRowChangeEventHandler handleRowChange = (sender, e) => {
                        if(e.Action == DataRowAction.Add) {
                            string docId = ((IDocumentSetPresenter)referencedDocumentSetPresenter).GetDocumentIdForRow(e.Row);
                            if(idToUnlinkException.ContainsKey(docId)) {
                                e.Row.RowError = Common.ExceptionMessageBuilder.GetMessageWithInner(idToUnlinkException[docId]);
                            }
                        }
                    };

                    table.RowChanged += handleRowChange;
                    try {
                        ((IDocumentSetPresenter)referencedDocumentSetPresenter).RefreshData();
                    }
                    finally {
                        // The handler is detached even when the refresh fails, so later refreshes
                        // leave row errors alone.
                        table.RowChanged -= handleRowChange;
                    }
                }
                finally {
                    table.AcceptChanges();                    
                }
            }
        }

        /// <summary>
        /// Creates a new tag through TagFactory with no preset id or type. If it is returned
        /// without error, its id joins the session list so it shows as just linked. On error the
        /// repository is rolled back and the error rethrown. The finally block rebuilds and
        /// refreshes the view in every case.
        /// </summary>
        void ILinkManagerPresenter.CreateNewObject([NotNull]IWin32Window hostWindow) {
            if(hostWindow == null) {
                throw new ArgumentNullException("hostWindow");
            }

            try {
                using(var tagFactory = new TagFactory(repository, hostWindow, settings, currentDocument)) {
                    AssetManagementException error;
                    BCDocument tagDoc = ((ITagFactory)tagFactory).CreateTag(new TagInfo { Id = null, Type = null },out error);
                    if(tagDoc != null) {
                        if(error == null) {
                            newlyLinkedDocumentIds.Add(tagDoc.ID);
                        }
                        // The created document is only needed for its id, so it is released at
                        // once.
                        tagDoc.Dispose();
                    }
                    if(error!=null) {
                        repository.Rollback();
                        throw error;
                    }
                    repository.Commit();
                }
            }
            finally {
                Reinitialize();
                repository.Refresh();
                ((IDocumentSetPresenter)referencedDocumentSetPresenter).RefreshData();
            }
        }

        /// <summary>
        /// Replaces every repository-bound object with a fresh fetch after a commit. The current
        /// document comes first, because the link manager and the referenced presenter are rebuilt
        /// on it. It throws AssetManagementException like the constructor when the settings no
        /// longer resolve the tag type, reference type or navigation view.
        /// </summary>
        public void Reinitialize() {

            if((currentDocument!=null)&&!currentDocument.IsDisposed) {
                currentDocument.Dispose();
            }
            currentDocument = (BCDocument)repository.GetFSObject(currentDocumentId);

            if((tagDocumentType != null) && !tagDocumentType.IsDisposed) {
                tagDocumentType.Dispose();
            }
            tagDocumentType = Utilities.GetTagDocumentType(settings, repository.Environment);
            if(tagDocumentType == null) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);
            }

            if((docRefType != null) && !docRefType.IsDisposed) {
                docRefType.Dispose();
            }
            docRefType = Utilities.GetTagReferenceType(settings, repository.Environment);
            if(docRefType == null) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_ReferenceTypeIsNotDefined);
            }
            if((navigationViewPropertyDefs != null) && !navigationViewPropertyDefs.IsDisposed) {
                navigationViewPropertyDefs.Dispose();
            }
            navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(settings,true, repository.Environment);
            if(navigationViewPropertyDefs == null) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_NavigationViewIsNotDefined);
            }

            // Entries that were the old tag type are already disposed by now and are skipped by
            // the IsDisposed check.
            foreach(var docType in includedDocumentTypes) {
                if((docType != null) && !docType.IsDisposed) {
                    docType.Dispose();
                }
            }
            includedDocumentTypes.Clear();
            includedDocumentTypes.Add(tagDocumentType);

            if(documentLinkManager != null) {
                ((IDisposable)documentLinkManager).Dispose();
            }
            documentLinkManager = new DocumentLinkManager(repository, currentDocument, docRefType,null,ownerWin);

            // Passes the new objects to the referenced presenter and reloads it, so its rows run
            // through the processors again with the new link manager.
            referencedDocumentSetPresenter.Reinitialize(repository, currentDocument, tagDocumentType, docRefType, navigationViewPropertyDefs, includedDocumentTypes);                       
            ((IDocumentSetPresenter)referencedDocumentSetPresenter).RefreshData();            
        }

        /// <summary>
        /// Callback for the search presenter. The "*" type becomes null, meaning no type filter.
        /// The current document and every document already in the referenced list are excluded, so
        /// results hold only documents that can newly be linked.
        /// </summary>
        void ProvideSearchParameters(out string tagId,out string description,out string tagType, out HashSet<string> documentIdsToBeExcluded) {
            tagId = ((ILinkManagerPresenter)this).TagId4Search;
            description = ((ILinkManagerPresenter)this).Description4Search;
            tagType = ((ILinkManagerPresenter)this).TagType4Search;
            if(AllObjectTypesMark.Equals(tagType)) {
                tagType = null;
            }

            // Throws when the referenced table has no Name column, before any ids are read from
            // its rows.
            if(((IDocumentSetPresenter)referencedDocumentSetPresenter).Data.Columns.IndexOf(Common.Names.Propeties.Name.name) < 0) {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerPresenter_ErrorMessage_InternalNameColumnIsNotFound);
            }
            documentIdsToBeExcluded = new HashSet<string>(StringComparer.Ordinal);
            documentIdsToBeExcluded.Add(currentDocumentId);
            foreach(DataRow row in ((IDocumentSetPresenter)referencedDocumentSetPresenter).Data.Rows) {
                documentIdsToBeExcluded.Add(((IDocumentSetPresenter)referencedDocumentSetPresenter).GetDocumentIdForRow(row));
            }
        }

        /// <summary>
        /// Runs the unlink check once per referenced row; the PopulationCompleted flag keeps later
        /// passes from repeating it. When IsUnlinkable returns false its message becomes a column
        /// error on Unlinkable, which UnlinkingAvailable then rejects. AcceptChanges in the finally
        /// block keeps these computed values from showing as user edits.
        /// </summary>
        void DelayedReferencedRowProcessor(DataRow tableRow) {
            if(tableRow == null) {
                throw new ArgumentNullException("tableRow");
            }
            string docId = ((IDocumentSetPresenter)referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
            // Rows without a document id are left unprocessed.
            if(!String.IsNullOrEmpty(docId)) {
                if(tableRow.IsNull(referencedPopulationCompletedColumn) || !(bool)tableRow[referencedPopulationCompletedColumn]) {
                    try {
                        tableRow.BeginEdit();
                        try {
                            tableRow[referencedPopulationCompletedColumn] = true;
                            string errorMessage;
                            bool unlinkableLinksAreEncountered = documentLinkManager.IsUnlinkable(docId, out errorMessage);
                            tableRow[referencedUnlinkableColumn] = unlinkableLinksAreEncountered;
                            if(!unlinkableLinksAreEncountered) {
                                tableRow.SetColumnError(referencedUnlinkableColumn, errorMessage);
                            }

                        }
                        finally {
                            tableRow.EndEdit();
                        }
                    }
                    finally {
                        tableRow.AcceptChanges();
                    }

                }
            }
        }

        /// <summary>
        /// Same pattern for search results: the linkability check runs once per row in the current
        /// link direction, and a negative result is recorded only as a column error on Linkable,
        /// which SelectionIsLinkable reads.
        /// </summary>
        void DelayedFoundRowProcessor(DataRow tableRow) {
            if(tableRow == null) {
                throw new ArgumentNullException("tableRow");
            }
            string docId = ((IDocumentSetPresenter)searchResultPresenter).GetDocumentIdForRow(tableRow);
            if(!String.IsNullOrEmpty(docId)) {
                if(tableRow.IsNull(foundPopulationCompletedColumn) || !(bool)tableRow[foundPopulationCompletedColumn]) {
                    try {
                        tableRow.BeginEdit();
                        try {
                            tableRow[foundPopulationCompletedColumn] = true;
                            string errorMessage;
                            bool isLinkable = documentLinkManager.IsLinkable(docId,referencesIsIncoming, out errorMessage);
                            if(!isLinkable) {
                                tableRow.SetColumnError(foundLinkableColumn, errorMessage);
                            }
                        }
                        finally {
                            tableRow.EndEdit();
                        }
                    }
                    finally {
                        tableRow.AcceptChanges();
                    }

                }
            }
        }

        /// <summary>
        /// Flags a freshly fetched referenced row as just linked when its id is in the session
        /// list, for example a tag linked or created a moment ago. It never asks for the row to be
        /// removed.
        /// </summary>
        void NewRowPostProcessor(object[] fetchedRow, DataRow tableRow, out bool remove) {
            string docId = ((IDocumentSetPresenter)referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
            tableRow[referencedJustNowLinkedColumn] = newlyLinkedDocumentIds.Contains(docId);
            remove = false;
        }
    }
}
