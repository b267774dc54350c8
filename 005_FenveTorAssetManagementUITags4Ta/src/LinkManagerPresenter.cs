/*
 * Runs a dialog that links the current document to tag documents and unlinks it from them, working
 * on a private clone of the repository. Two table presenters feed the view: one lists documents
 * the current document already references, the other lists search results. Hidden columns added to
 * each table are filled lazily by delayed row processors. These ask a DocumentLinkManager whether
 * a row can be linked in either direction or unlinked, and store the reason as a column error when
 * it cannot. Link and UnLink act on the selected rows, commit, then call Reinitialize, which
 * re-fetches the document, types and link manager from the repository. Dispose commits, then
 * releases the held objects before the repository itself.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO.MemoryMappedFiles;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using static FenveTor.AssetManagement.Common.Names;
using static FenveTor.AssetManagement.Common.Names.Propeties;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.UI.WhereUsed;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    /// <summary>
    /// Members are implemented explicitly, so most of them are reachable only through
    /// ILinkManagerPresenter or IDisposable references.
    /// </summary>
    internal class LinkManagerPresenter : ILinkManagerPresenter, IDisposable
    {
        #region Constructor

        /// <summary>
        /// Checks repository, settings and currentDocument for null; owner is not checked. A
        /// missing reference type, tag document type or navigation view definition in the settings
        /// aborts construction with an AssetManagementException.
        /// </summary>
        public LinkManagerPresenter(BCRepository repository, EnvironmentSet settings, BCDocument currentDocument,
                IWin32Window owner)
        {
            if (repository == null)
                throw new ArgumentNullException("repository");

            if (settings == null)
                throw new ArgumentNullException("settings");

            if (currentDocument == null)
                throw new ArgumentNullException("currentDocument");

            this.ownerWin = owner;
            this.settings = settings;

            // Only the ID is kept for later use, because the document object is disposed and
            // fetched again by ID on each Reinitialize.
            this.currentDocumentId = currentDocument.ID;

            // Every read and commit in this class goes through this clone. The current document is
            // fetched again from it rather than using the instance the caller passed.
            this.repository = repository.Clone();
            this.currentDocument = (BCDocument)this.repository.GetFSObject(this.currentDocumentId);

            this.docRefType = Utilities.GetTagReferenceType(this.settings, this.repository.Environment);
            if (this.docRefType == null)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_ReferenceTypeIsNotDefined);

            this.tagDocumentType = Utilities.GetTagDocumentType(this.settings, this.repository.Environment);
            if (this.tagDocumentType == null)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_ObjectDocumentTypeIsNotDefined);

            this.navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(this.settings, true, this.repository.Environment);
            if (this.navigationViewPropertyDefs == null)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_NavigationViewIsNotDefined);

            // The list is readonly and handed to both presenters, so Reinitialize clears and
            // refills it in place instead of replacing it.
            this.includedDocumentTypes.Add(Utilities.GetTagDocumentType(this.settings, this.repository.Environment));

            // Evaluated once from the caller's document instance and not recalculated by
            // Reinitialize.
            this.userHasPrivilegeForCurrentDocument = Utilities.IsUserPrivilegedToManageDocumentLinks(currentDocument);

            this.documentLinkManager = new DocumentLinkManager(this.repository, this.currentDocument, this.docRefType, null, ownerWin);

            #region Referenced document set presenter setup

            // Three hidden helper columns are appended to this presenter's table before its first
            // refresh. AcceptChanges then leaves the table in an unchanged state.
            this.referencedDocumentSetPresenter = new LinkManagerReferencedDocumentsPresenter(this.settings,
                    this.repository, this.currentDocument, this.tagDocumentType, this.docRefType,
                    this.navigationViewPropertyDefs, this.includedDocumentTypes, true);

            // Unlinkable column:
            this.referencedUnlinkableColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.Add(this.referencedUnlinkableColumn);

            // Just now linked column:
            this.referencedJustNowLinkedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.Add(this.referencedJustNowLinkedColumn);

            // Population completed column:
            this.referencedPopulationCompletedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.Add(this.referencedPopulationCompletedColumn);

            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.AcceptChanges();

            // Flags each fetched row whose ID is in newlyLinkedDocumentIds, so documents linked
            // during this session stay marked after every refresh. remove is always false, so no
            // row is dropped here.
            this.referencedDocumentSetPresenter.NewRowPostProcessor =
                    delegate (object[] fetchedRow, DataRow tableRow, out bool remove) {
                        string docId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
                        tableRow[this.referencedJustNowLinkedColumn] = this.newlyLinkedDocumentIds.Contains(docId);
                        remove = false;
                    };

            // Fills the unlinkable and population-completed columns per row after the fetch,
            // instead of during it.
            this.referencedDocumentSetPresenter.DelayedRowProcessor = this.DelayedReferencedRowProcessor;

            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).RefreshData();

            #endregion Referenced document set presenter setup

            #region Search result presenter setup

            // ProvideSearchParameters is passed as a callback, so the search criteria and
            // exclusions are read each time a search runs, not at construction.
            this.searchResultPresenter = new LinkManagerStandaloneSearchResultPresenter(this.currentDocument.Name,
                    this.settings, this.ProvideSearchParameters,
                    this.repository, this.tagDocumentType, this.includedDocumentTypes, this.docRefType, true);

            // Linkable as incoming:
            this.linkableAsIncomingColumn.Caption = AssetManagement_UI_Tags4Tag.LinkManagerPresenter_IncomingColumn_Caption;
            // Both linkability columns get captions but start hidden. Their values and column
            // errors come from DelayedFoundRowProcessor and are read by LinkingAvailability.
            this.linkableAsIncomingColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.searchResultPresenter).Data.Columns.Add(this.linkableAsIncomingColumn);

            // Linkable as outgoing:
            this.linkableAsOutgoingColumn.Caption = AssetManagement_UI_Tags4Tag.LinkManagerPresenter_OutgoingColumn_Caption;
            this.linkableAsOutgoingColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.searchResultPresenter).Data.Columns.Add(this.linkableAsOutgoingColumn);

            // Population completed column:
            this.foundPopulationCompletedColumn.ExtendedProperties["Hidden"] = true;
            ((IDocumentSetPresenter)this.searchResultPresenter).Data.Columns.Add(this.foundPopulationCompletedColumn);

            ((IDocumentSetPresenter)this.searchResultPresenter).Data.AcceptChanges();

            // Computes linkability in both directions per found row, lazily.
            this.searchResultPresenter.DelayedRowProcessor = this.DelayedFoundRowProcessor;

            #endregion Search result presenter setup

            // Search scope is global only when tagSet exists and globalSearchScope is true; a null
            // setting or a missing tagSet gives false.
            if (this.settings.tagSet != null)
                this.searchScopeIsGlobal = this.settings.tagSet.globalSearchScope ?? false;

            // The distinct values of the configured indication property are loaded once. If the
            // property definition is not found, the set is empty. If no property is configured at
            // all, the field stays null.
            if (this.settings.tagSet != null && !MeridianObjectId.IsNullOrEmpty(this.settings.tagSet.objectIndicationProperty))
            {
                // The property definition is disposed as soon as its values have been read.
                using (BCPropertyDef propertyDef = Utilities.GetPropertyDefByName(this.settings.tagSet.objectIndicationProperty, this.repository.Environment))
                    if (propertyDef != null)
                        this.objectIndicationPropertyValues = new HashSet<string>(Utilities.GetDistinctPropertyValues(propertyDef));

                // Guarantees a non-null set whenever an indication property is configured, even if
                // its definition could not be resolved.
                if (this.objectIndicationPropertyValues == null)
                    this.objectIndicationPropertyValues = new HashSet<string>();
            }
        }

        /// <summary>
        /// Finalizes an instance of the <see cref="LinkManagerPresenter" /> class.
        /// </summary>
        ~LinkManagerPresenter()
        {
            // Passes false, so from the finalizer only the Disposed flag is set; the repository
            // and its objects are not touched.
            this.Dispose(false);
        }

        #endregion Constructor

        #region Properties

        /// <summary>
        /// Gets a value indicating whether this instance is already disposed.
        /// </summary>
        /// <value>
        ///     <c>true</c> if this instance is already disposed; otherwise, <c>false</c>.
        /// </value>
        protected bool Disposed
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the referenced document set presenter.
        /// </summary>
        /// <value>
        /// The referenced document set presenter.
        /// </value>
        IAsyncDocumentSetPresenter ILinkManagerPresenter.ReferencedDocumentSetPresenter
        {
            get { return referencedDocumentSetPresenter; }
        }

        /// <summary>
        /// Gets the search result presenter.
        /// </summary>
        /// <value>
        /// The search result presenter.
        /// </value>
        IAsyncFragmentingDocumentSetPresenter ILinkManagerPresenter.SearchResultPresenter
        {
            get { return this.searchResultPresenter; }
        }

        /// <summary>
        /// Gets the reference direction column.
        /// </summary>
        /// <value>
        /// The reference direction column.
        /// </value>
        DataColumn ILinkManagerPresenter.ReferenceDirectionColumn
        {
            // This column belongs to the referenced-documents presenter, unlike the other columns
            // exposed here, which this class creates itself.
            get { return this.referencedDocumentSetPresenter.ReferenceDirectionColumn; }
        }

        /// <summary>
        /// Gets the referenced unlinkable column.
        /// </summary>
        /// <value>
        /// The referenced unlinkable column.
        /// </value>
        DataColumn ILinkManagerPresenter.ReferencedUnlinkableColumn
        {
            get { return this.referencedUnlinkableColumn; }
        }

        /// <summary>
        /// Gets the referenced just now linked column.
        /// </summary>
        /// <value>
        /// The referenced just now linked column.
        /// </value>
        DataColumn ILinkManagerPresenter.ReferencedJustNowLinkedColumn
        {
            get { return this.referencedJustNowLinkedColumn; }
        }

        /// <summary>
        /// Gets the object indication property values sorted.
        /// </summary>
        /// <returns></returns>
        List<string> ILinkManagerPresenter.GetObjectIndicationPropertyValues()
        {
            // Works on a copy so callers cannot change the stored set. The mark is removed if it
            // occurs as a real value, the rest is sorted case-insensitively, and the mark is
            // inserted first. Example: {"valve", "*", "Pump"} gives ["*", "Pump", "valve"]. A null
            // set gives just ["*"].
            List<string> clone = this.objectIndicationPropertyValues != null
                    ? new List<string>(this.objectIndicationPropertyValues)
                    : new List<string>();

            if (clone.Contains(LinkManagerPresenter.AllObjectTypesMark))
                clone.Remove(LinkManagerPresenter.AllObjectTypesMark);

            clone.Sort(StringComparer.OrdinalIgnoreCase);

            clone.Insert(0, LinkManagerPresenter.AllObjectTypesMark);

            return clone;
        }

        /// <summary>
        /// Gets a value indicating whether the scope of search is global.
        /// </summary>
        /// <value>
        /// <c>true</c> if scope of search is global; otherwise, <c>false</c>.
        /// </value>
        bool ILinkManagerPresenter.SearchScopeIsGlobal
        {
            get { return this.searchScopeIsGlobal; }
        }

        /// <summary>
        /// Gets and sets the tag by what the search for tags is done.
        /// </summary>
        /// <value>
        /// The tag identifier for search.
        /// </value>
        string ILinkManagerPresenter.tagId4Search
        {
            // These three search properties are set from outside and read back by
            // ProvideSearchParameters through the interface cast.
            get;
            set;
        }

        /// <summary>
        /// Gets and sets the description that used for the search for tags.
        /// </summary>
        /// <value>
        /// The description for search.
        /// </value>
        string ILinkManagerPresenter.description4Search
        {
            get;
            set;
        }

        /// <summary>
        /// Gets and sets the tag type by that the search for tags is done.
        /// </summary>
        /// <value>
        /// The type of the tag for search.
        /// </value>
        string ILinkManagerPresenter.tagType4Search
        {
            get;
            set;
        }

        /// <summary>
        /// Gets a value indicating whether the user of this instance can edit the links of the current document.
        /// </summary>
        /// <value>
        ///   <c>true</c> if the user of this instance can edit the links of the current document; otherwise, <c>false</c>.
        /// </value>
        bool ILinkManagerPresenter.UserHasEditPrivilege
        {
            get { return this.userHasPrivilegeForCurrentDocument; }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Releases unmanaged and, optionally, managed resources.
        /// </summary>
        /// <param name="disposing">If <c>true</c> both managed and unmanaged resources get disposed, else only
        /// unmanaged resources get disposed.</param>
        protected virtual void Dispose(bool disposing)
        {
            // Repeated calls do nothing after the first. If the repository is already disposed,
            // nothing else is released, but the flag is still set.
            if (!this.Disposed)
            {
                if (disposing && !this.repository.IsDisposed)
                {
                    // Any commit failure is swallowed, so the remaining objects are still
                    // released.
                    try
                    {
                        this.repository.Commit();
                    }
                    catch
                    {
                    }

                    // Dependents are released first and the repository last, since every other
                    // object was obtained from it.
                    if (this.referencedDocumentSetPresenter != null)
                        ((IDisposable)this.referencedDocumentSetPresenter).Dispose();

                    if (this.searchResultPresenter != null)
                        ((IDisposable)this.searchResultPresenter).Dispose();

                    if (this.documentLinkManager != null)
                        ((IDisposable)this.documentLinkManager).Dispose();

                    if (this.tagDocumentType != null && !this.tagDocumentType.IsDisposed)
                        (this.tagDocumentType).Dispose();

                    if (this.docRefType != null && !this.docRefType.IsDisposed)
                        (this.docRefType).Dispose();

                    if (this.navigationViewPropertyDefs != null && !this.navigationViewPropertyDefs.IsDisposed)
                        this.navigationViewPropertyDefs.Dispose();

                    // Each included type is disposed only if it is not already disposed, since it
                    // may be the same object as tagDocumentType.
                    foreach (BCDocumentType includedType in this.includedDocumentTypes)
                        if (includedType != null && !includedType.IsDisposed)
                            (includedType).Dispose();

                    if (this.currentDocument != null && !this.currentDocument.IsDisposed)
                        (this.currentDocument).Dispose();

                    this.repository.Dispose();
                }

                this.Disposed = true;
            }
        }

        /// <summary>
        /// Releases unmanaged and disposable managed resources.
        /// </summary>
        void IDisposable.Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Both directions start as allowed; any selected row carrying an error in a linkability
        /// column clears that direction. The loop stops once both are false. An empty list yields
        /// true for both. Rows the delayed processor has not reached yet carry no error, so they
        /// count as linkable. Example: row A has an incoming error only, row B has none; the result
        /// is incoming false, outgoing true.
        /// </summary>
        void ILinkManagerPresenter.LinkingAvailability(IList<DataRow> foundRows, out bool incoming, out bool outgoing)
        {
            incoming = true;
            outgoing = true;
            foreach (DataRow tableRow in foundRows)
            {
                if (!string.IsNullOrEmpty(tableRow.GetColumnError(this.linkableAsIncomingColumn)))
                    incoming = false;

                if (!string.IsNullOrEmpty(tableRow.GetColumnError(this.linkableAsOutgoingColumn)))
                    outgoing = false;

                if (!incoming && !outgoing)
                    return;
            }
        }

        /// <summary>
        /// Links each selected found row. On success the ID is recorded and the row leaves the
        /// search results; on failure the message becomes the row error. Commit and Reinitialize
        /// run only if no exception escapes. The repository refresh and the referenced-list reload
        /// in the outer finally always run.
        /// </summary>
        void ILinkManagerPresenter.Link(IList<DataRow> foundRows, bool asIncoming)
        {
            try
            {
                DataTable srDataTable = ((IDocumentSetPresenter)this.searchResultPresenter).Data;
                try
                {
                    foreach (DataRow tableRow in foundRows)
                    {
                        string docId = ((IDocumentSetPresenter)this.searchResultPresenter).GetDocumentIdForRow(tableRow);
                        string errorMessage;

                        if (this.documentLinkManager.Link(docId, asIncoming, out errorMessage))
                        {
                            this.newlyLinkedDocumentIds.Add(docId);
                            // The row is removed from the table, not from foundRows, so iteration
                            // over the caller's list goes on.
                            srDataTable.Rows.Remove(tableRow);
                        }
                        else
                        {
                            tableRow.RowError = errorMessage;
                        }
                    }
                }
                finally
                {
                    // Applied even when a link throws, so removals and row errors already made are
                    // accepted into the table.
                    srDataTable.AcceptChanges();
                }

                this.repository.Commit();
                this.Reinitialize();
            }
            finally
            {
                this.repository.Refresh();
                ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).RefreshData();
            }
        }

        /// <summary>
        /// Returns false as soon as any selected row has an unlinkable column error; an empty list
        /// returns true.
        /// </summary>
        bool ILinkManagerPresenter.UnlinkingAvailable(IList<DataRow> referencedRows)
        {
            foreach (DataRow tableRow in referencedRows)
                if (!string.IsNullOrEmpty(tableRow.GetColumnError(this.referencedUnlinkableColumn)))
                    return false;

            return true;
        }

        /// <summary>
        /// Splits the selected rows by reference direction and unlinks them in batches, committing
        /// after each batch. Each ID's outcome is recorded, and after the final reload the
        /// remaining rows show their recorded exception message as the row error.
        /// </summary>
        void ILinkManagerPresenter.UnLink(IList<DataRow> referencedRows)
        {
            // The HashSet drops duplicate rows, so no document is unlinked twice in one call.
            HashSet<DataRow> rowsToUnLink = new HashSet<DataRow>(referencedRows);

            List<string> forwardTraverseIds = new List<string>();
            List<string> reverseTraverseIds = new List<string>();

            Dictionary<string, Exception> idToUnlinkException = new Dictionary<string, Exception>(rowsToUnLink.Count,
                StringComparer.Ordinal);

            foreach (DataRow tableRow in rowsToUnLink)
            {
                string docId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
                List<string> traverseIds;
                // An exact, case-sensitive "Out" sends the ID to the reverse list. Any other
                // value, including DBNull (which prints as an empty string), goes to the forward
                // list.
                if ("Out".Equals(tableRow[this.referencedDocumentSetPresenter.ReferenceDirectionColumn].ToString(),
                        StringComparison.Ordinal))
                {
                    traverseIds = reverseTraverseIds;
                }
                else
                {
                    traverseIds = forwardTraverseIds;
                }

                traverseIds.Add(docId);
            }

            // Commits and rebuilds the link manager before unlinking, so the batches start from
            // the committed state.
            this.repository.Commit();
            this.Reinitialize();

            // Number of IDs passed to the link manager per Unlink call.
            const int StepCount = 30;

            try
            {
                int i;

                if (forwardTraverseIds.Count > 0)
                {
                    for (i = 0; i < forwardTraverseIds.Count; i += StepCount)
                    {
                        // Size of the current batch. Example with 65 IDs: i = 0 takes 30, i = 30
                        // takes 30, i = 60 takes the remaining 5.
                        int steps = i + StepCount < forwardTraverseIds.Count ? StepCount : forwardTraverseIds.Count - i;
                        IList<string> ids = forwardTraverseIds.GetRange(i, steps);
                        IEnumerator<string> idEnumerator = ids.GetEnumerator();
                        // The first flag is true for the forward list here and false for the
                        // reverse list below. The call yields one exception or null per ID, in
                        // order.
                        IEnumerator<Exception> unlinkExceptionEnumerator = this.documentLinkManager
                            .Unlink(ids, true, true).GetEnumerator();

                        // Pairs IDs with results by position and stops at whichever sequence ends
                        // first. A null result means the unlink succeeded, so the ID is no longer
                        // flagged as newly linked.
                        while (idEnumerator.MoveNext() && unlinkExceptionEnumerator.MoveNext())
                        {
                            idToUnlinkException[idEnumerator.Current] = unlinkExceptionEnumerator.Current;

                            if (unlinkExceptionEnumerator.Current == null && this.newlyLinkedDocumentIds.Contains(idEnumerator.Current))
                                this.newlyLinkedDocumentIds.Remove(idEnumerator.Current);
                        }

                        // Committing and rebuilding after each batch means a later failure does
                        // not undo earlier batches, and the next batch uses freshly fetched
                        // objects.
                        this.repository.Commit();
                        this.Reinitialize();
                    }
                }

                // Same batching for references pointing the other way.
                if (reverseTraverseIds.Count > 0)
                {
                    for (i = 0; i < reverseTraverseIds.Count; i += StepCount)
                    {
                        int steps = i + StepCount < reverseTraverseIds.Count ? StepCount : reverseTraverseIds.Count - i;
                        IList<string> ids = reverseTraverseIds.GetRange(i, steps);
                        IEnumerator<string> idEnumerator = ids.GetEnumerator();
                        IEnumerator<Exception> unlinkExceptionEnumerator = this.documentLinkManager
                            .Unlink(ids, false, true).GetEnumerator();

                        while (idEnumerator.MoveNext() && unlinkExceptionEnumerator.MoveNext())
                        {
                            idToUnlinkException[idEnumerator.Current] = unlinkExceptionEnumerator.Current;

                            if (unlinkExceptionEnumerator.Current == null && this.newlyLinkedDocumentIds.Contains(idEnumerator.Current))
                                this.newlyLinkedDocumentIds.Remove(idEnumerator.Current);
                        }

                        this.repository.Commit();
                        this.Reinitialize();
                    }
                }
            }
            finally
            {
                // Runs whether or not an unlink threw, so the list is always reloaded and the
                // recorded outcomes are attached.
                DataTable rdDataTable = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data;
                try
                {
                    // Only rows added by this refresh whose ID was attempted in this call receive
                    // the recorded exception text as their row error.
                    DataRowChangeEventHandler lambda4RowChanged = delegate (object sender, DataRowChangeEventArgs e) {
                            if (e.Action == DataRowAction.Add)
                            {
                                string docId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(e.Row);
                                if (idToUnlinkException.ContainsKey(docId))
                                    e.Row.RowError = ExceptionMessageBuilder.GetMessageWithInner(idToUnlinkException[docId]);
                            }
                    };
                    // The handler is attached only for this one refresh and is detached in the
                    // finally block, so later refreshes do not reapply these errors.
                    rdDataTable.RowChanged += lambda4RowChanged;
                    try
                    {
                        ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).RefreshData();
                    }
                    finally
                    {
                        rdDataTable.RowChanged -= lambda4RowChanged;
                    }
                }
                finally
                {
                    // Leaves the reloaded rows in the unchanged state.
                    rdDataTable.AcceptChanges();
                }
            }
        }

        /// <summary>
        /// Disposes and re-fetches, in order, the current document, tag document type, reference
        /// type and navigation view definitions, then rebuilds the included types and the link
        /// manager from them. It then hands the new objects to the referenced-documents presenter
        /// and refreshes that list. If a type or definition is missing, the exception leaves the
        /// objects replaced up to that point. The search presenter is not reinitialized here.
        /// </summary>
        public void Reinitialize()
        {
            if (this.currentDocument != null && !this.currentDocument.IsDisposed)
                this.currentDocument.Dispose();

            // Uses the stored ID, because the old object has just been disposed.
            this.currentDocument = (BCDocument)this.repository.GetFSObject(this.currentDocumentId);

            if (this.tagDocumentType != null && !this.tagDocumentType.IsDisposed)
                this.tagDocumentType.Dispose();

            this.tagDocumentType = Utilities.GetTagDocumentType(this.settings, this.repository.Environment);
            if (this.tagDocumentType == null)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_ObjectDocumentTypeIsNotDefined);

            if (this.docRefType != null && !this.docRefType.IsDisposed)
                this.docRefType.Dispose();

            this.docRefType = Utilities.GetTagReferenceType(this.settings, this.repository.Environment);
            if (this.docRefType == null)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_ReferenceTypeIsNotDefined);

            if (this.navigationViewPropertyDefs != null && !this.navigationViewPropertyDefs.IsDisposed)
                this.navigationViewPropertyDefs.Dispose();

            this.navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(this.settings, true, this.repository.Environment);
            if (this.navigationViewPropertyDefs == null)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_NavigationViewIsNotDefined);

            foreach (BCDocumentType includedType in this.includedDocumentTypes)
                if (includedType != null && !includedType.IsDisposed)
                    (includedType).Dispose();

            this.includedDocumentTypes.Clear();
            // From now on the list holds the tagDocumentType instance itself.
            this.includedDocumentTypes.Add(this.tagDocumentType);

            if (this.documentLinkManager != null)
                ((IDisposable)this.documentLinkManager).Dispose();

            // Built last, because it depends on the freshly fetched document and reference type.
            this.documentLinkManager = new DocumentLinkManager(this.repository, this.currentDocument, this.docRefType,
                    null, this.ownerWin);

            this.referencedDocumentSetPresenter.Reinitialize(this.repository, this.currentDocument,
                    this.tagDocumentType, this.docRefType, this.navigationViewPropertyDefs,
                    this.includedDocumentTypes);

            ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).RefreshData();
        }

        /// <summary>
        /// Called by the search presenter when it runs a search. The all-types mark "*" becomes a
        /// null type filter, and a null tagType stays null. The referenced table must contain the
        /// name column, or an AssetManagementException is thrown. The current document and every
        /// currently referenced document are excluded from the results, with IDs compared
        /// ordinally.
        /// </summary>
        private void ProvideSearchParameters(out string tagId, out string description, out string tagType,
            out HashSet<string> documentIdsToBeExcluded)
        {
            tagId = ((ILinkManagerPresenter)this).tagId4Search;
            description = ((ILinkManagerPresenter)this).description4Search;
            tagType = ((ILinkManagerPresenter)this).tagType4Search;

            if (LinkManagerPresenter.AllObjectTypesMark.Equals(tagType))
                tagType = null;

            if (((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Columns.IndexOf(Name.name) < 0)
                throw new AssetManagementException(AssetManagement_UI_Tags4Tag.LinkManagerPresenter_ErrorMessage_InternalNameColumnIsNotFound);

            documentIdsToBeExcluded = new HashSet<string>(StringComparer.Ordinal);
            documentIdsToBeExcluded.Add(this.currentDocumentId);

            foreach (DataRow tableRow in ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).Data.Rows)
                documentIdsToBeExcluded.Add(((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow));
        }

        /// <summary>
        /// Rows without an ID, and rows already marked as populated, are skipped. The completion
        /// flag is set before IsUnlinkable is called, so a row is processed once even if that call
        /// fails. BeginEdit and EndEdit group the updates. The column error written here is what
        /// UnlinkingAvailable checks.
        /// </summary>
        private void DelayedReferencedRowProcessor(DataRow tableRow)
        {
            if (tableRow == null)
                throw new ArgumentNullException("tableRow");

            string docId = ((IDocumentSetPresenter)this.referencedDocumentSetPresenter).GetDocumentIdForRow(tableRow);
            if (string.IsNullOrEmpty(docId))
                return;

            // A null flag means the row has not been processed yet.
            if (!tableRow.IsNull(this.referencedPopulationCompletedColumn)
                    && (bool)tableRow[this.referencedPopulationCompletedColumn])
                return;

            try
            {
                tableRow.BeginEdit();
                try
                {
                    tableRow[this.referencedPopulationCompletedColumn] = true;

                    string unlinkabilityError;
                    bool isUnLinkable = this.documentLinkManager.IsUnlinkable(docId, out unlinkabilityError);

                    tableRow[this.referencedUnlinkableColumn] = isUnLinkable;
                    if (!isUnLinkable)
                        tableRow.SetColumnError(this.referencedUnlinkableColumn, unlinkabilityError);
                }
                finally
                {
                    tableRow.EndEdit();
                }
            }
            finally
            {
                // Runs even if IsUnlinkable throws, so the row is accepted with the completion
                // flag already set.
                tableRow.AcceptChanges();
            }
        }

        /// <summary>
        /// Works like DelayedReferencedRowProcessor, but checks linkability in both directions. The
        /// shared error variable is consumed right after each call, so each direction gets its own
        /// message.
        /// </summary>
        private void DelayedFoundRowProcessor(DataRow tableRow)
        {
            if (tableRow == null)
                throw new ArgumentNullException("tableRow");

            string docId = ((IDocumentSetPresenter)this.searchResultPresenter).GetDocumentIdForRow(tableRow);
            if (string.IsNullOrEmpty(docId))
                return;

            if (!tableRow.IsNull(this.foundPopulationCompletedColumn)
                    && (bool)tableRow[this.foundPopulationCompletedColumn])
                return;

            try
            {
                tableRow[this.foundPopulationCompletedColumn] = true;

                string unlinkabilityError;
                bool isLinkableAsIncoming = this.documentLinkManager.IsLinkable(docId, true, out unlinkabilityError);
                tableRow[this.linkableAsIncomingColumn] = isLinkableAsIncoming;
                if (!isLinkableAsIncoming)
                    tableRow.SetColumnError(this.linkableAsIncomingColumn, unlinkabilityError);

                bool isLinkableAsOutgoing = this.documentLinkManager.IsLinkable(docId, false, out unlinkabilityError);
                tableRow[this.linkableAsOutgoingColumn] = isLinkableAsOutgoing;
                if (!isLinkableAsOutgoing)
                    tableRow.SetColumnError(this.linkableAsOutgoingColumn, unlinkabilityError);
            }
            finally
            {
                tableRow.AcceptChanges();
            }
        }

        #endregion Methods

        #region Constants

        /// <summary>
        /// List entry meaning "no type filter": GetObjectIndicationPropertyValues always puts it
        /// first and ProvideSearchParameters maps it to null.
        /// </summary>
        private const string AllObjectTypesMark = "*";

        private const string LinkableAsIncomingColumnName = "LinkableAsIncoming";
        private const string LinkableAsOutgoingColumnName = "LinkableAsOutgoing";
        private const string UnlinkableColumnName = "Unlinkable";
        private const string JustNowLinkedColumnName = "JustNowLinked";
        /// <summary>
        /// Used for a column in both tables, through two separate DataColumn instances, since a
        /// DataColumn can belong to only one DataTable.
        /// </summary>
        private const string PopulationCompletedColumnName = "PopulationCompleted";

        #endregion Constants

        #region Static fields

        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LinkManagerPresenter));

        #endregion Static fields

        #region Fields

        private readonly EnvironmentSet settings;
        private readonly string currentDocumentId;
        private readonly List<BCDocumentType> includedDocumentTypes = new List<BCDocumentType>();
        private readonly HashSet<string> objectIndicationPropertyValues;
        private readonly LinkManagerReferencedDocumentsPresenter referencedDocumentSetPresenter;
        private readonly DataColumn referencedUnlinkableColumn = new DataColumn(UnlinkableColumnName, typeof(string));
        private readonly DataColumn referencedJustNowLinkedColumn = new DataColumn(JustNowLinkedColumnName, typeof(bool));
        private readonly DataColumn referencedPopulationCompletedColumn = new DataColumn(PopulationCompletedColumnName, typeof(bool));

        private readonly LinkManagerStandaloneSearchResultPresenter searchResultPresenter;
        private readonly DataColumn linkableAsIncomingColumn = new DataColumn(LinkableAsIncomingColumnName, typeof(bool));
        private readonly DataColumn linkableAsOutgoingColumn = new DataColumn(LinkableAsOutgoingColumnName, typeof(bool));
        private readonly DataColumn foundPopulationCompletedColumn = new DataColumn(PopulationCompletedColumnName, typeof(bool));

        /// <summary>
        /// IDs linked during this presenter's lifetime and not unlinked since. Read by
        /// NewRowPostProcessor to flag rows.
        /// </summary>
        private readonly List<string> newlyLinkedDocumentIds = new List<string>();

        /// <summary>
        /// Private clone created in the constructor and disposed last in Dispose.
        /// </summary>
        private BCRepository repository;
        /// <summary>
        /// This field and the type, definition and link-manager fields below are disposed and
        /// replaced by each Reinitialize call.
        /// </summary>
        private BCDocument currentDocument;
        private readonly bool searchScopeIsGlobal;
        private BCDocumentType tagDocumentType;
        private BCDocRefType docRefType;
        private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private DocumentLinkManager documentLinkManager;
        private readonly bool userHasPrivilegeForCurrentDocument;
        private readonly IWin32Window ownerWin;
        #endregion Fields
    }
}
