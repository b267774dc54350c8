/*
 * Runs the dialog state for linking and unlinking the current document to other documents in the
 * library: it validates the configured reference type, tag document type and navigation view, then
 * wires two table presenters, one for documents already referenced and one for search results.
 * Both tables get hidden bool/string columns that delayed row processors fill lazily with per-row
 * link or unlink checks from a DocumentLinkManager. Link and UnLink change references through that
 * manager, commit the working repository, call Reinitialize to reload every cached object, and
 * refresh the referenced table. The working repository and every cached object it hands out are
 * owned here and released in Dispose.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Server;
using System.Windows.Forms;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    /// <summary>
    /// Implements ILinkManagerPresenter explicitly, so the view reaches most members only through
    /// the interface; Reinitialize is the one public member.
    /// </summary>
    public class LinkManagerPresenter : ILinkManagerPresenter, IDisposable
    {
        //
        // Privates
        //
        private const string AllDocumentTypesMark = "*";

        /// <summary>
        /// Hidden string column on the search table; only its column error is used, and a non-empty
        /// error means the row cannot be linked.
        /// </summary>
        private const string LinkableColumnName = "Linkable";

        /// <summary>
        /// Hidden bool column on the referenced table; it holds IsUnlinkable's result, and its
        /// column error holds the reason when that is false.
        /// </summary>
        private const string UnlinkableColumnName = "Unlinkable";

        /// <summary>
        /// Set on each referenced row as it is added, true when the row's document was linked
        /// earlier in this presenter's life.
        /// </summary>
        private const string JustNowLinkedColumnName = "JustNowLinked";

        /// <summary>
        /// Shared name for the two "already checked" flags, one per table, so a delayed processor
        /// runs its check for a row only once.
        /// </summary>
        private const string PopulationCompletedColumnName = "PopulationCompleted";

        private readonly EnvironmentSet settings;

        /// <summary>
        /// Kept as an ID so Reinitialize can fetch a fresh document object from the repository
        /// after each commit.
        /// </summary>
        private readonly string currentDocumentId;

        /// <summary>
        /// Document types offered for linking; the same list object is handed to both child
        /// presenters and is cleared and refilled by Reinitialize.
        /// </summary>
        private readonly List<BCDocumentType> includedDocumentTypes = new List<BCDocumentType>();

        private readonly Dictionary<string, string> documentTypeIdByNames = new Dictionary<string, string>();

        private readonly DataColumn referencedUnlinkableColumn = new DataColumn(UnlinkableColumnName, typeof(bool));

        private readonly DataColumn referencedJustNowLinkedColumn = new DataColumn(JustNowLinkedColumnName, typeof(bool));

        private readonly DataColumn referencedPopulationCompletedColumn = new DataColumn(PopulationCompletedColumnName, typeof(bool));

        private readonly DataColumn foundLinkableColumn = new DataColumn(LinkableColumnName, typeof(string));

        private readonly DataColumn foundPopulationCompletedColumn = new DataColumn(PopulationCompletedColumnName, typeof(bool));

        /// <summary>
        /// IDs linked by Link and not yet unlinked again; NewReferencedRowPostProcessor reads it to
        /// fill the JustNowLinked column.
        /// </summary>
        private readonly List<string> newlyLinkedDocumentIds = new List<string>();

        /// <summary>
        /// The object returned by Clone() in the constructor; this class commits, refreshes and
        /// disposes it, not the caller's repository.
        /// </summary>
        private BCRepository repository;

        private BCDocument currentDocument;

        private BCDocumentType tagDocumentType;

        private BCDocRefType docRefType;

        private BCCollection<BCPropertyDef> navigationViewPropertyDefs;

        /// <summary>
        /// Display names captured once in the constructor; GetDocumentTypeValues builds the picker
        /// list from this set, and Reinitialize does not rebuild it.
        /// </summary>
        private readonly HashSet<string> documentTypeNames;

        private readonly LinkManagerReferencedDocumentsPresenter referencedDocumentSetPresenter;

        private readonly LinkManagerStandaloneSearchResultPresenter searchResultPresenter;

        private DocumentLinkManager documentLinkManager;

        /// <summary>
        /// Read from settings once; false when documentSet or its flag is missing.
        /// </summary>
        private readonly bool searchScopeIsGlobal;

        /// <summary>
        /// Direction passed to Link and IsLinkable for new references.
        /// </summary>
        private readonly bool referencesIsIncoming;

        private readonly bool userHasPrivilegeForCurrentDocument;

        private readonly IWin32Window ownerWin;

        //
        // Constructors
        //
        public LinkManagerPresenter(BCRepository repository, EnvironmentSet settings, BCDocument currentDocument, IWin32Window owner)
        {
            // Arguments are checked before anything is cloned or fetched, so a failure here leaves
            // nothing to dispose.
            if (repository == null)
            {
                throw new ArgumentNullException("repository");
            }

            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            if (currentDocument == null)
            {
                throw new ArgumentNullException("currentDocument");
            }

            this.ownerWin = owner;
            this.settings = settings;
            this.currentDocumentId = currentDocument.ID;
            this.repository = repository.Clone();
            // The document is fetched again by ID from the working repository, so every later call
            // works on objects from the same repository; if the fetch yields no BCDocument the
            // field is null.
            this.currentDocument = this.repository.GetFSObject(this.currentDocumentId) as BCDocument;

            // Determine whether the reference type has been specified.
            this.docRefType = Utilities.GetTagReferenceType(this.settings, this.repository.Environment);
            // Missing configuration throws AssetManagementException with a resource message rather
            // than leaving the presenter half usable.
            if (this.docRefType == null)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_ReferenceTypeIsNotDefined);
            }

            // Determine whether the document type of an object document has been specified.
            this.tagDocumentType = Utilities.GetTagDocumentType(this.settings, this.repository.Environment);
            if (this.tagDocumentType == null)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);
            }

            this.navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(this.settings, tagNavigationView: false, environment: this.repository.Environment);
            if (this.navigationViewPropertyDefs == null)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_NavigationViewIsNotDefined);
            }

            // Save information about all the document types in this Document Library.
            // Filter out internal and system's document types ( technical document, object document ).
            foreach (BCDocumentType documentType in this.repository.Environment.DocumentTypes)
            {
                // Types whose names start with either internal prefix, and the tag document type
                // itself, are left out of both the picker and the searches.
                if (!documentType.Name.StartsWith("_HybridPartDocument") &&
                    !documentType.Name.StartsWith("_EmergencyDocument_") &&
                    documentType.Name != tagDocumentType.Name)
                {
                    this.includedDocumentTypes.Add(documentType);
                }
            }

            // The setting is negated: refenceIsIncomingForDocument true gives false here, while
            // false, a missing referenceSet or a null flag all give true.
            this.referencesIsIncoming = !(settings.referenceSet?.refenceIsIncomingForDocument ?? false);
            // Checked once against the caller's document object, not the refetched one, and not
            // checked again after Reinitialize.
            this.userHasPrivilegeForCurrentDocument = Utilities.IsUserPrivilegedToManageDocumentLinks(currentDocument);

            this.documentLinkManager = new DocumentLinkManager(this.repository, this.currentDocument, this.docRefType,customNewReferenceNameSelector: null,owner);
            
            // The hidden columns are added to the presenter's table before RefreshData fills it,
            // so every fetched row already has them.
            this.referencedDocumentSetPresenter = new LinkManagerReferencedDocumentsPresenter(this.settings, this.repository, this.currentDocument, this.tagDocumentType, this.docRefType, this.navigationViewPropertyDefs, this.includedDocumentTypes, bidirectional: false);
            // The "Hidden" extended property marks a column that the table view is not meant to
            // show.
            this.referencedUnlinkableColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.Add(this.referencedUnlinkableColumn);
            this.referencedJustNowLinkedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.Add(this.referencedJustNowLinkedColumn);
            this.referencedPopulationCompletedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.Add(this.referencedPopulationCompletedColumn);
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.AcceptChanges();

            // Processors are attached before the first RefreshData so the initial rows get the
            // JustNowLinked flag and the lazy unlink check.
            this.referencedDocumentSetPresenter.NewRowPostProcessor = this.NewReferencedRowPostProcessor;
            this.referencedDocumentSetPresenter.DelayedRowProcessor = this.DelayedReferencedRowProcessor;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).RefreshData();

            // The search presenter pulls its criteria through ProvideSearchParameters each time it
            // searches, instead of being given fixed values.
            this.searchResultPresenter = new LinkManagerStandaloneSearchResultPresenter(
                currentDocumentName: this.currentDocument.Name, 
                settings: this.settings, 
                searchParametersRetriever: this.ProvideSearchParameters, 
                repository: this.repository, 
                tagDocumentType: this.tagDocumentType,
                includedDocumentTypes: this.includedDocumentTypes, 
                docRefType: this.docRefType,
                false);
            // The search table gets only a linkable column and a completion flag, with no
            // JustNowLinked column, because linked rows are removed from it by Link.
            this.foundLinkableColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.searchResultPresenter).Data.Columns.Add(this.foundLinkableColumn);
            this.foundPopulationCompletedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.searchResultPresenter).Data.Columns.Add(this.foundPopulationCompletedColumn);
            ((IDocumentSetPresenter)this.searchResultPresenter).Data.AcceptChanges();
            // Only a delayed processor is set here, so search rows get their linkability check
            // lazily and no new-row post-processing.
            this.searchResultPresenter.DelayedRowProcessor = this.DelayedFoundRowProcessor;

            // The scope of searching.
            this.searchScopeIsGlobal = settings.documentSet?.globalSearchScope ?? false;
            // A HashSet, so two types with the same display name appear once in the picker.
            this.documentTypeNames = new HashSet<string>(from documentType in includedDocumentTypes
                                                         select documentType.DisplayName);
        }

        //
        // Overrides
        //
        ~LinkManagerPresenter()
        {
            // Finalizer path: disposing is false, so no managed object is touched and only the
            // Disposed flag is set.
            Dispose(disposing: false);
        }

        protected bool Disposed { get; private set; }

        //
        // Privates
        //
        void IDisposable.Dispose()
        {
            Dispose(disposing: true);
            // Once disposed explicitly, the finalizer is not needed.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // Repeated calls do nothing after the first; Disposed is set even when the repository
            // was already disposed and nothing else was released.
            if (!this.Disposed)
            {
                // When the repository is already disposed, the commit and all the object disposals
                // below are skipped.
                if (disposing && !this.repository.IsDisposed)
                {
                    try
                    {
                        // Pending changes are committed before teardown; any failure is swallowed
                        // so the objects below are still released.
                        this.repository.Commit();
                    }
                    catch
                    {
                        // nop.
                    }

                    // Child presenters and the link manager are released before the cached objects
                    // and repository they were built on.
                    if (this.referencedDocumentSetPresenter != null)
                    {
                        ((IDisposable)this.referencedDocumentSetPresenter).Dispose();
                    }

                    if (this.searchResultPresenter != null)
                    {
                        ((IDisposable)this.searchResultPresenter).Dispose();
                    }

                    if (this.documentLinkManager != null)
                    {
                        ((IDisposable)this.documentLinkManager).Dispose();
                    }

                    if (this.tagDocumentType != null && !this.tagDocumentType.IsDisposed)
                    {
                        this.tagDocumentType.Dispose();
                    }

                    if (this.docRefType != null && !this.docRefType.IsDisposed)
                    {
                        this.docRefType.Dispose();
                    }

                    if (this.navigationViewPropertyDefs  != null && !this.navigationViewPropertyDefs.IsDisposed)
                    {
                        this.navigationViewPropertyDefs.Dispose();
                    }

                    // The document types came from the working repository's environment and are
                    // released here one by one, skipping any already disposed.
                    foreach (var type in this.includedDocumentTypes)
                    {
                        if (type != null && !type.IsDisposed)
                        {
                            type.Dispose();
                        }
                    }

                    if (this.currentDocument != null && !this.currentDocument.IsDisposed)
                    {
                        this.currentDocument.Dispose();
                    }

                    // The working repository goes last, after every object taken from it.
                    this.repository.Dispose();
                }

                this.Disposed = true;
            }
        }

        IAsyncDocumentSetPresenter ILinkManagerPresenter.ReferencedDocumentSetPresenter => this.referencedDocumentSetPresenter;

        IAsyncFragmentingDocumentSetPresenter ILinkManagerPresenter.SearchResultPresenter => this.searchResultPresenter;

        DataColumn ILinkManagerPresenter.ReferencedUnlinkableColumn => this.referencedUnlinkableColumn;

        DataColumn ILinkManagerPresenter.ReferencedJustNowLinkedColumn => this.referencedJustNowLinkedColumn;

        DataColumn ILinkManagerPresenter.SearchResultLinkableColumn => this.foundLinkableColumn;

        List<string> ILinkManagerPresenter.GetDocumentTypeValues()
        {
            // Copies the set so the stored names are not changed.
            var result = new List<string>(this.documentTypeNames);

            // A type whose display name is itself "*" is dropped so the mark appears only once and
            // keeps its meaning.
            if (result.Contains(AllDocumentTypesMark))
            {
                result.Remove(AllDocumentTypesMark);
            }

            // Example: names {"Drawing", "assembly"} sort ignoring case to ["assembly",
            // "Drawing"], and the mark goes in front, giving ["*", "assembly", "Drawing"].
            result.Sort(StringComparer.OrdinalIgnoreCase);
            result.Insert(0, AllDocumentTypesMark);

            return result;
        }

        bool ILinkManagerPresenter.SearchScopeIsGlobal => this.searchScopeIsGlobal;

        /// <summary>
        /// Search criteria set by the view and read back by ProvideSearchParameters when the search
        /// presenter asks for them.
        /// </summary>
        string ILinkManagerPresenter.DocumentName4Search { get; set; }

        string ILinkManagerPresenter.Description4Search { get; set; }

        string ILinkManagerPresenter.DocumentTypeDisplayName4Search { get; set; }

        bool ILinkManagerPresenter.UserIsPrivilegedToEditLinks => this.userHasPrivilegeForCurrentDocument;

        /// <summary>
        /// Returns false as soon as one selected row carries a linkable-column error from
        /// DelayedFoundRowProcessor; an empty selection returns true.
        /// </summary>
        bool ILinkManagerPresenter.SelectionIsLinkable(IList<DataRow> foundRows)
        {
            foreach (var row in foundRows)
            {
                // Rows not yet checked by the delayed processor have no error and so count as
                // linkable.
                if (row.HasErrors && !string.IsNullOrEmpty(row.GetColumnError(this.foundLinkableColumn)))
                {
                    return false;
                }
            }

            return true;
        }

        void ILinkManagerPresenter.Link(IList<DataRow> foundRows)
        {
            try
            {
                // Linked rows are removed from the search table so they cannot be linked twice;
                // failed rows stay and show the reason.
                DataTable table = ((IDocumentSetPresenter)this.searchResultPresenter).Data;
                try
                {
                    foreach (DataRow row in foundRows)
                    {
                        // The ID is read before any removal, because a removed row no longer
                        // belongs to the table.
                        string documentId = ((IDocumentSetPresenter)this.searchResultPresenter).GetDocumentIdForRow(row);
                        string errorMessage;
                        if (this.documentLinkManager.Link(documentId, this.referencesIsIncoming, out errorMessage))
                        {
                            // Remembered so the row added for this document on the next referenced
                            // refresh is flagged JustNowLinked.
                            this.newlyLinkedDocumentIds.Add(documentId);
                            table.Rows.Remove(row);
                        }
                        else
                        {
                            // The row keeps its place in the table with the manager's message as
                            // its row error.
                            row.RowError = errorMessage;
                        }
                    }
                }
                finally
                {
                    // Runs even if a Link call throws, so removals and row errors are accepted and
                    // the table does not show them as pending changes.
                    table.AcceptChanges();
                }

                // The commit and Reinitialize happen only if the loop finished; an exception skips
                // them and goes straight to the outer finally.
                this.repository.Commit();
                this.Reinitialize();
            }
            finally
            {
                // Always reloads repository state and the referenced list, so new references
                // appear after a successful link and the list stays current after a failure.
                this.repository.Refresh();
                ((ILinkManagerPresenter)this).ReferencedDocumentSetPresenter.RefreshData();
            }
        }

        /// <summary>
        /// Returns false if any selected row has an error on the unlinkable column set by
        /// DelayedReferencedRowProcessor; an empty selection returns true.
        /// </summary>
        bool ILinkManagerPresenter.UnlinkingAvailable(IList<DataRow> referencedRows)
        {
            foreach (var row in referencedRows)
            {
                if (!string.IsNullOrEmpty(row.GetColumnError(this.referencedUnlinkableColumn)))
                {
                    return false;
                }
            }

            return true;
        }

        void ILinkManagerPresenter.UnLink(IList<DataRow> referencedRows)
        {
            // The set drops a row selected twice, so each document is unlinked at most once.
            HashSet<DataRow> rows = new HashSet<DataRow>(referencedRows);
            List<string> inDocumentIds = new List<string>();
            List<string> outDocumentIds = new List<string>();
            // Ordinal dictionaries because document IDs are compared as exact strings.
            Dictionary<string, DataRow> idToRow = new Dictionary<string, DataRow>(rows.Count, StringComparer.Ordinal);
            // Filled with the result for every processed ID, null where the unlink succeeded; the
            // finally block uses it to attach messages to rows.
            Dictionary<string, Exception> idToUnlinkException = new Dictionary<string, Exception>(rows.Count, StringComparer.Ordinal);

            foreach (DataRow row in rows)
            {
                string documentId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(row);
                ("Out".Equals(row[this.referencedDocumentSetPresenter.ReferenceDirectionColumn].ToString(), StringComparison.Ordinal) ? outDocumentIds : inDocumentIds).Add(documentId);
                idToRow[documentId] = row;
            }

            try
            {
                // Incoming references go first, in chunks of 30, and outgoing ones after.
                if (inDocumentIds.Count > 0)
                {
                    const int chunkSize = 30;
                    for (int index = 0; index < inDocumentIds.Count; index += chunkSize)
                    {
                        // Count is 30 until the tail; with 65 IDs the chunks start at 0, 30 and
                        // 60, and at 60 the sum 90 is not below 65, so the last chunk takes 65 -
                        // 60 = 5.
                        IList<string> chunk = inDocumentIds.GetRange(index, ((index + chunkSize) < inDocumentIds.Count) ? chunkSize : inDocumentIds.Count - index);
                        var chunkIterator = chunk.GetEnumerator();
                        var exceptionIterator = this.documentLinkManager.Unlink(chunk, incoming: true, true).GetEnumerator();
                        // IDs and results are paired in order; the loop stops at the shorter
                        // sequence, so IDs without a returned result get no entry.
                        while (chunkIterator.MoveNext() && exceptionIterator.MoveNext())
                        {
                            DataRow row = idToRow[chunkIterator.Current];
                            idToUnlinkException[chunkIterator.Current] = exceptionIterator.Current;

                            // A successfully unlinked document loses its just-linked mark so it is
                            // not flagged if linked again later.
                            if (exceptionIterator.Current == null && this.newlyLinkedDocumentIds.Contains(chunkIterator.Current))
                            {
                                this.newlyLinkedDocumentIds.Remove(chunkIterator.Current);
                            }
                        }

                        // Each chunk is committed and the cached objects and link manager rebuilt
                        // before the next chunk, so the next chunk uses fresh objects.
                        this.repository.Commit();
                        this.Reinitialize();
                    }
                }

                if (outDocumentIds.Count > 0)
                {
                    const int chunkSize = 30;
                    for (int index = 0; index < outDocumentIds.Count; index += chunkSize)
                    {
                        IList<string> chunk = outDocumentIds.GetRange(index, ((index + chunkSize) < outDocumentIds.Count) ? chunkSize : outDocumentIds.Count - index);
                        var chunkIterator = chunk.GetEnumerator();
                        var exceptionIterator = this.documentLinkManager.Unlink(chunk, incoming: false, true).GetEnumerator();
                        while (chunkIterator.MoveNext() && exceptionIterator.MoveNext())
                        {
                            DataRow row = idToRow[chunkIterator.Current];
                            idToUnlinkException[chunkIterator.Current] = exceptionIterator.Current;

                            if (exceptionIterator.Current == null && this.newlyLinkedDocumentIds.Contains(chunkIterator.Current))
                            {
                                this.newlyLinkedDocumentIds.Remove(chunkIterator.Current);
                            }
                        }

                        this.repository.Commit();
                        this.Reinitialize();
                    }
                }
            }
            finally
            {
                // Runs even if a chunk throws, so the list always reflects what was really
                // unlinked.
                var table = ((ILinkManagerPresenter)this).ReferencedDocumentSetPresenter.Data;
                try
                {
                    // The refresh rebuilds rows, so errors cannot be set on the old row objects;
                    // instead each row added during the refresh is matched by ID and gets its
                    // recorded result message.
                    DataRowChangeEventHandler handler = (sender, e) =>
                    {
                        if (e.Action == DataRowAction.Add)
                        {
                            string documentId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(e.Row);

                            if (idToUnlinkException.ContainsKey(documentId))
                            {
                                e.Row.RowError = ExceptionMessageBuilder.GetMessageWithInner(idToUnlinkException[documentId]);
                            }
                        }
                    };

                    // The handler is attached only for this one refresh and always detached
                    // afterwards, so later refreshes do not reuse stale results.
                    table.RowChanged += handler;
                    try
                    {
                        ((ILinkManagerPresenter)this).ReferencedDocumentSetPresenter.RefreshData();
                    }
                    finally
                    {
                        table.RowChanged -= handler;
                    }
                }
                finally
                {
                    // Accepts the row errors and added rows so the table has no pending changes.
                    table.AcceptChanges();
                }
            }
        }

        /// <summary>
        /// Disposes each cached object and fetches it again from the repository; Link and UnLink
        /// call this after each commit so later work uses current objects.
        /// </summary>
        public void Reinitialize()
        {
            if (this.currentDocument != null && !this.currentDocument.IsDisposed)
            {
                this.currentDocument.Dispose();
            }
            // The document is fetched before the link manager is rebuilt below, since the new
            // manager is created for this object.
            this.currentDocument = this.repository.GetFSObject(this.currentDocumentId) as BCDocument;

            if (this.tagDocumentType != null && !this.tagDocumentType.IsDisposed)
            {
                this.tagDocumentType.Dispose();
            }
            // The tag type must be reloaded before the type filter below, which compares names
            // against it.
            this.tagDocumentType = Utilities.GetTagDocumentType(this.settings, this.repository.Environment);
            // Each missing setting throws as in the constructor, leaving the presenter with the
            // objects reloaded up to that point.
            if (this.tagDocumentType == null)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);
            }

            if (this.docRefType != null && !this.docRefType.IsDisposed)
            {
                this.docRefType.Dispose();
            }
            this.docRefType = Utilities.GetTagReferenceType(this.settings, this.repository.Environment);
            if (this.docRefType == null)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_ReferenceTypeIsNotDefined);
            }

            if (this.navigationViewPropertyDefs != null && !this.navigationViewPropertyDefs.IsDisposed )
            {
                this.navigationViewPropertyDefs.Dispose();
            }

            this.navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(this.settings, tagNavigationView: false, environment: this.repository.Environment);
            if (this.navigationViewPropertyDefs == null)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_NavigationViewIsNotDefined);
            }

            foreach (var type in this.includedDocumentTypes)
            {
                if (type != null && !type.IsDisposed)
                {
                    type.Dispose();
                }
            }
            
            // Cleared and refilled in place rather than replaced, because the child presenters
            // were given this same list object.
            this.includedDocumentTypes.Clear();

            foreach (BCDocumentType documentType in repository.Environment.DocumentTypes)
            {
                if (!documentType.Name.StartsWith("_HybridPartDocument") &&
                    !documentType.Name.StartsWith("_EmergencyDocument_") &&
                    documentType.Name != tagDocumentType.Name)
                {
                    this.includedDocumentTypes.Add(documentType);
                }
            }

            // The old manager still refers to the disposed document and reference type, so it is
            // released and a new one built on the reloaded objects.
            if (this.documentLinkManager != null)
            {
                ((IDisposable)this.documentLinkManager).Dispose();
            }

            this.documentLinkManager = new DocumentLinkManager(this.repository, this.currentDocument, this.docRefType, customNewReferenceNameSelector: null, owner: ownerWin);

            // Only the referenced presenter is handed the reloaded objects and refreshed; the
            // search presenter is not reinitialized here.
            this.referencedDocumentSetPresenter.Reinitialize(this.repository, this.currentDocument, this.tagDocumentType, this.docRefType, this.navigationViewPropertyDefs, this.includedDocumentTypes);
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).RefreshData();
        }

        //
        // Privates
        //
        private void ProvideSearchParameters(out string documentName, out string description, out string documentTypeDisplayName, out HashSet<string> documentIdsToBeExcluded)
        {
            documentName = ((ILinkManagerPresenter)this).DocumentName4Search;
            description = ((ILinkManagerPresenter)this).Description4Search;
            documentTypeDisplayName = ((ILinkManagerPresenter)this).DocumentTypeDisplayName4Search;
            // The "any type" mark becomes null, so the search receives no type name.
            if (AllDocumentTypesMark.Equals(documentTypeDisplayName))
            {
                documentTypeDisplayName = null;
            }

            // Document IDs are read from the referenced table below, which needs this name column,
            // so its absence is treated as an error.
            if (((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.IndexOf(Names.Propeties.Name.name) < 0)
            {
                throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerPresenter_ErrorMessage_InternalNameColumnIsNotFound);
            }

            // The current document and every document already in the referenced list are excluded,
            // so search results offer only documents not yet linked.
            documentIdsToBeExcluded = new HashSet<string>(StringComparer.Ordinal);
            documentIdsToBeExcluded.Add(this.currentDocumentId);
            foreach (DataRow row in ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Rows)
            {
                documentIdsToBeExcluded.Add(((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(row));
            }
        }

        /// <summary>
        /// Called lazily per referenced row; it checks whether the row's document can be unlinked
        /// and records the answer in the hidden columns.
        /// </summary>
        private void DelayedReferencedRowProcessor(DataRow tableRow)
        {
            if (tableRow == null)
            {
                throw new ArgumentNullException("tableRow");
            }

            string documentId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
            // Rows without a document ID are left untouched and are checked again on the next
            // call.
            if (!string.IsNullOrEmpty(documentId))
            {
                // A null or false completion flag means the row has not been checked yet; once
                // true, later calls skip the row.
                if (tableRow.IsNull(this.referencedPopulationCompletedColumn) || (!((bool)tableRow[this.referencedPopulationCompletedColumn])))
                {
                    try
                    {
                        tableRow.BeginEdit();
                        try
                        {
                            // The flag is set before the check, so a row whose check throws is
                            // still marked done and is not retried.
                            tableRow[this.referencedPopulationCompletedColumn] = true;
                            string errorDetails;
                            bool isUnlinkable = this.documentLinkManager.IsUnlinkable(documentId, out errorDetails);
                            tableRow[this.referencedUnlinkableColumn] = isUnlinkable;
                            if (!isUnlinkable)
                            {
                                // The reason is stored as a column error, which UnlinkingAvailable
                                // reads to block unlinking the selection.
                                tableRow.SetColumnError(this.referencedUnlinkableColumn, errorDetails);
                            }
                        }
                        finally
                        {
                            tableRow.EndEdit();
                        }
                    }
                    finally
                    {
                        // Runs even if the check throws, so the hidden values do not mark the row
                        // as modified.
                        tableRow.AcceptChanges();
                    }
                }
            }
        }

        /// <summary>
        /// Same lazy, once-per-row pattern as DelayedReferencedRowProcessor, but for search rows
        /// and using IsLinkable with the configured direction.
        /// </summary>
        private void DelayedFoundRowProcessor(DataRow tableRow)
        {
            if (tableRow == null)
            {
                throw new ArgumentNullException("tableRow");
            }

            string documentId = ((IDocumentSetPresenter)this.searchResultPresenter).GetDocumentIdForRow(tableRow);
            if (!string.IsNullOrEmpty(documentId))
            {
                if (tableRow.IsNull(this.foundPopulationCompletedColumn) || (!((bool)tableRow[this.foundPopulationCompletedColumn])))
                {
                    try
                    {
                        tableRow.BeginEdit();
                        try
                        {
                            tableRow[this.foundPopulationCompletedColumn] = true;
                            string errorDetails;
                            // Only a failure is recorded, as a column error on the linkable
                            // column; success leaves the row without error, which
                            // SelectionIsLinkable treats as linkable.
                            if (!this.documentLinkManager.IsLinkable(documentId, this.referencesIsIncoming, out errorDetails))
                            {
                                tableRow.SetColumnError(this.foundLinkableColumn, errorDetails);
                            }
                        }
                        finally
                        {
                            tableRow.EndEdit();
                        }
                    }
                    finally
                    {
                        tableRow.AcceptChanges();
                    }
                }
            }
        }

        /// <summary>
        /// Called as each referenced row is added; it never removes rows and only sets the
        /// JustNowLinked flag from newlyLinkedDocumentIds.
        /// </summary>
        private void NewReferencedRowPostProcessor(object[] fetchedRow, DataRow tableRow, out bool remove)
        {
            string documentId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
            tableRow[this.referencedJustNowLinkedColumn] = this.newlyLinkedDocumentIds.Contains(documentId);
            remove = false;
        }
    }
}
