/*
 * Builds a table comparing the tags found in a CAD drawing stored in a document vault with the
 * vault objects that carry those tag ids, and lets the user link, unlink, create and edit those
 * objects from that table. A refresh loads the objects the drawing already references, extracts
 * tags from the drawing (through a COM tag extractor or a regular-expression text search), loads
 * further objects whose tag id matches, adds placeholder rows for tags that have no object, and
 * then gives every row a status. Rows are grouped in shared dictionaries keyed by tag id and then
 * by tag type, and the status logic, UpdateObjectInfo and the link operations all read and change
 * those groups, so a refresh must run before they mean anything. All vault work goes through a
 * repository cloned from the drawing's repository. CreateNewObjects commits it every 100 rows and
 * re-fetches the vault objects after each commit, and Dispose commits once more before releasing
 * everything.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Common;
using MeridianAd = FenveTor.InnoCielo.Meridian;
using MeridianAdClient = FenveTor.InnoCielo.Meridian.Client;
using MeridianAdServer = FenveTor.InnoCielo.Meridian.Server;
using ICTags = FenveTor.InnoCielo.Interop.ICTagExtractor;

using log4net;
using System.Windows.Forms;
using System.IO;
using FenveTor.AssetManagement.Settings.Environment;

namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Every presenter member is an explicit interface implementation, so callers reach it only
    /// through IAutoCadTagSynchronizerPresenter; IDisposable is explicit too, so disposal needs a
    /// cast or a using statement.
    /// </summary>
    public class AutoCadTagSynchronizerPresenter : IAutoCadTagSynchronizerPresenter, IDisposable
    {
        /// <summary>
        /// Shared by all instances; every failure path below logs here before rethrowing or
        /// wrapping.
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(AutoCadTagSynchronizerPresenter));

        /// <summary>
        /// Name handed to RunNewWizard when a new tag object document is created in
        /// CreateNewObjectDocument.
        /// </summary>
        private const string NewTagDocumentName = "tag.tag";

        /// <summary>
        /// Cloned from the caller's document in the constructor; every vault read, write, commit
        /// and search in this class goes through it, and Dispose releases it last.
        /// </summary>
        private readonly MeridianAdServer.BCRepository repository;
        /// <summary>
        /// Chooses the extraction path in RefreshTable: true uses the regular-expression text
        /// search, false uses the COM tag extractor. It is changeable through TextTags and takes
        /// effect on the next refresh.
        /// </summary>
        private bool _fromText;

        private readonly EnvironmentSet settings;
        /// <summary>
        /// Re-fetched from repository by szDocID in ResetVaultObjects; CloseTransaction disposes it
        /// and sets it to null, so it is only valid between a reset and the next commit.
        /// </summary>
        private MeridianAdServer.BCDocument document;
        /// <summary>
        /// The drawing's id, kept so the document can be fetched again after each commit disposes
        /// the previous instance.
        /// </summary>
        private string szDocID;
        private MeridianAdServer.BCDocumentType tagDocumentType;
        private MeridianAdServer.BCDocRefType docRefType;
        /// <summary>
        /// Direction flag passed to every IsLinkable, Link and Unlink call on documentLinkManager;
        /// fixed at construction from the reference settings.
        /// </summary>
        private readonly bool referencesIsIncoming;
        private readonly DocumentLinkManager documentLinkManager;
        private readonly PropertyCollectionForAutoCadSynchronizerSearch propertyCollection;
        /// <summary>
        /// Supplied from outside through the Data property; null means refreshes do nothing. Rows
        /// are created with NewTagRow and only added to it at the end of RefreshTable.
        /// </summary>
        private AutoCadTagSynchronizerDataSet.TagDataTable table;
        /// <summary>
        /// When false, a vault object or document tag whose type has no group yet joins the first
        /// existing group for that tag id instead of opening its own, so types no longer separate
        /// rows. Defaults to true.
        /// </summary>
        private bool _IncludeTagTypeInComparison = true;
        private readonly IWin32Window ownerWin;
        private readonly MeridianAdClient.BCServiceProvider _services;

        /// <summary>
        /// Tag id to tag type to rows, both levels ignoring case. Each list holds the rows for one
        /// id and type: vault object rows, or a single placeholder row with no ObjectId when only
        /// the drawing has that tag. The status methods work entirely from this structure.
        /// </summary>
        private Dictionary<string, Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>>> tableRowsByTagTypeByTagId;
        /// <summary>
        /// Object id to its row, used by LoadObjectsByTags to skip objects already loaded as
        /// references so no object gets two rows.
        /// </summary>
        private Dictionary<string, AutoCadTagSynchronizerDataSet.TagRow> tableRowByObjectId;

        /// <summary>
        /// Tag id to the set of types the drawing contains for it; an id missing here means the tag
        /// exists only in the vault.
        /// </summary>
        private Dictionary<string, HashSet<string>> documentTagTypesByTagId;
        /// <summary>
        /// The raw tag list from the last extraction, one entry per tag found, duplicates included.
        /// </summary>
        private IList<TagInfo> documentTags;

        /// <summary>
        /// Set once by Dispose(bool) so a second Dispose or the finalizer does nothing more.
        /// </summary>
        private bool Disposed { get; set; }

        public AutoCadTagSynchronizerPresenter(MeridianAdServer.BCDocument document,
                                               EnvironmentSet settings,
                                               MeridianAdClient.BCServiceProvider Services,
                                               bool FromText,
                                               IWin32Window owner)
        {
            // Services is not checked here; it is only passed on to the service providers built
            // later.
            if (document == null)
            {
                throw new ArgumentNullException("document");
            }
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            // Dictionaries are created once and cleared by each refresh, so the same instances
            // live as long as the presenter.
            tableRowsByTagTypeByTagId = new Dictionary<string, Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>>>(StringComparer.OrdinalIgnoreCase);
            tableRowByObjectId = new Dictionary<string, AutoCadTagSynchronizerDataSet.TagRow>(StringComparer.OrdinalIgnoreCase);
            documentTagTypesByTagId = new Dictionary<string, HashSet<string>>(StringComparer.OrdinalIgnoreCase);
            documentTags = new List<TagInfo>();

            _services = Services;
            this.settings = settings;

            ownerWin = owner;

            _fromText = FromText;

            // The repository is cloned and only the document id is kept; ResetVaultObjects then
            // fetches this presenter's own document object through the clone, and the caller's
            // document object is not used again.
            repository = document.Repository.Clone();
            szDocID = document.ID;
            // False because documentLinkManager and propertyCollection are assigned further down;
            // with true, ResetVaultObjects would call members on those still-null fields.
            ResetVaultObjects(false);
            // A missing reference type or tag document type means the settings cannot drive any
            // link or search, so construction fails here rather than later.
            if (docRefType == null)
            {
                throw new AssetManagementException();
            }
            if (tagDocumentType == null)
            {
                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotGetObjectDocumentType);
            }

            propertyCollection = new PropertyCollectionForAutoCadSynchronizerSearch(repository.Environment, this.settings);

            // A null reference set falls back to false.
            referencesIsIncoming = settings.referenceSet?.refenceIsIncomingForDocument ?? false;
            // Uses the field document, the instance fetched through the cloned repository, not the
            // constructor argument.
            documentLinkManager = new DocumentLinkManager(repository, this.document, docRefType, null, ownerWin);
        }

        ~AutoCadTagSynchronizerPresenter()
        {
            // Runs with disposing false, which only sets Disposed; the vault objects are managed
            // wrappers and are not touched from the finalizer thread.
            Dispose(false);
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
            // Finalization is suppressed because everything was released by Dispose(true).
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// When the repository has already been disposed, nothing is committed or released here and
        /// only the flag is set.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing && !repository.IsDisposed)
                {
                    try
                    {
                        // Pending vault changes are committed before release; a failing commit is
                        // swallowed so the link manager, property collection, vault objects and
                        // repository are still disposed.
                        repository.Commit();
                    }
                    catch
                    {
                    }
                    ((IDisposable)documentLinkManager).Dispose();
                    ((IDisposable)propertyCollection).Dispose();
                    // The IsDisposed checks keep each vault object from being disposed a second
                    // time.
                    if (!tagDocumentType.IsDisposed)
                    {
                        tagDocumentType.Dispose();
                    }
                    if (!docRefType.IsDisposed)
                    {
                        docRefType.Dispose();
                    }
                    if (!document.IsDisposed)
                    {
                        document.Dispose();
                    }
                    // The repository goes last because the objects disposed above were obtained
                    // through it.
                    repository.Dispose();
                }
                Disposed = true;
            }
        }

        /// <summary>
        /// Fetches the drawing, the tag reference type and the tag document type again through
        /// repository. With fResetAll the link manager and property collection also receive the new
        /// objects, which is required after CloseTransaction because it disposed the ones they
        /// held.
        /// </summary>
        private void ResetVaultObjects(bool fResetAll)
        {
            // refresh document object with "repository" used
            document = (MeridianAdServer.BCDocument)repository.GetFSObject(szDocID);
            docRefType = Utilities.GetTagReferenceType(settings, repository.Environment);
            tagDocumentType = Utilities.GetTagDocumentType(settings, repository.Environment);

            if (fResetAll)
            {
                documentLinkManager.ResetVaultObjects(document, docRefType);
                propertyCollection.ReSetEnvironment(repository.Environment);
            }
        }

        /// <summary>
        /// Disposes the vault objects and nulls their fields before committing. Any member that
        /// reads document, docRefType or tagDocumentType needs ResetVaultObjects(true) after this
        /// call, as CreateNewObjects does.
        /// </summary>
        private void CloseTransaction()
        {
            if (document != null && !document.IsDisposed)
            {
                document.Dispose(); document = null;
            }
            if (docRefType != null && !docRefType.IsDisposed)
            {
                docRefType.Dispose(); docRefType = null;
            }
            if (tagDocumentType != null && !tagDocumentType.IsDisposed)
            {
                tagDocumentType.Dispose(); tagDocumentType = null;
            }
            repository.Commit();
        }

        public static bool IsDocumentTypeSupported(MeridianAdServer.BCDocument document)
        {
            // The extension is lower-cased before the lookup, so a display name such as Plan.DWG
            // matches the .dwg entry.
            return supportedFileExtensions.Contains(Path.GetExtension(document.DisplayName).ToLowerInvariant());
        }

        #region IAutoCadTagSynchronizerPresenter Members

        bool IAutoCadTagSynchronizerPresenter.UserHasEditPrivilege
        {
            // Edit rights are decided by the link manager for the current drawing; this property
            // adds no check of its own.
            get { return documentLinkManager.UserHasPrivilegeForCurrentDocumentLinkManagement; }
        }

        void IAutoCadTagSynchronizerPresenter.RefreshData()
        {
            (this as IAutoCadTagSynchronizerPresenter).RefreshData(null);
        }

        void IAutoCadTagSynchronizerPresenter.RefreshData(IWin32Window hostWindow)
        {
            // Without a table set through Data there is nothing to fill, so the call returns
            // quietly.
            if (table == null) return;

            try
            {
                RefreshTable(hostWindow);
            }
            catch (AssetManagementException ame)
            {
                // Only AssetManagementException is logged and wrapped with the refresh message;
                // any other exception passes through unchanged after RefreshTable has cleared the
                // table.
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_DataRefreshFailed, ame);

                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_DataRefreshFailed, ame);
            }
        }

        AutoCadTagSynchronizerDataSet.TagDataTable IAutoCadTagSynchronizerPresenter.Data
        {
            get { return table; }
            set
            {
                // Assigning a table empties its rows; the dictionaries still describe the previous
                // refresh until RefreshData runs again.
                table = value;
                if (table != null)
                {
                    table.Rows.Clear();
                }
            }
        }

        bool IAutoCadTagSynchronizerPresenter.IsRowApplicableForLink(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            string errorMessage;

            // A row can be linked only when it is not yet referenced, carries an object id and the
            // link manager accepts that object; the manager's error message is discarded.
            return !row.Referenced
                && !row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId)
                && documentLinkManager.IsLinkable(row.ObjectId, referencesIsIncoming, out errorMessage);
        }

        bool IAutoCadTagSynchronizerPresenter.IsRowApplicableForUnlink(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            string errorMessage;

            // The mirror of the link check: the row must already be referenced and the link
            // manager must allow removing that reference.
            return row.Referenced
                && !row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId)
                && documentLinkManager.IsUnlinkable(row.ObjectId, out errorMessage);
        }

        bool IAutoCadTagSynchronizerPresenter.IsRowApplicableForCreateNewObjects(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            // Depends on StatusNumber written by SetStatus, so only rows the last status pass
            // marked OnlyInDocument qualify.
            return row.StatusNumber == (byte)TagSyncTagStatus.OnlyInDocument;
        }

        bool IAutoCadTagSynchronizerPresenter.IsRowApplicableForEditObject(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            // Editing only needs an object id; link state and status do not matter.
            return !row.IsObjectIdNull() && !string.IsNullOrEmpty(row.ObjectId);
        }

        IEnumerable<AssetManagementException> IAutoCadTagSynchronizerPresenter.Link(IList<AutoCadTagSynchronizerDataSet.TagRow> rows)
        {
            return (this as IAutoCadTagSynchronizerPresenter).Link(rows, null);
        }

        /// <summary>
        /// Returns one entry per input row in the same order: null when the row was linked or was
        /// already referenced, otherwise the reason it failed.
        /// </summary>
        IEnumerable<AssetManagementException> IAutoCadTagSynchronizerPresenter.Link(IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IWin32Window hostWindow)
        {
            try
            {
                // This throw happens inside the try, so it is logged by the outer catch before it
                // propagates.
                if (rows == null)
                {
                    throw new ArgumentNullException("rows");
                }

                var result = new List<AssetManagementException>(rows.Count());
                foreach (var row in rows)
                {
                    if (row.Referenced)
                    {
                        result.Add(null);
                    }
                    else
                    {
                        try
                        {
                            string errorMessage;
                            // Referenced is set only when Link reports success; on failure the
                            // manager's message becomes the row's exception.
                            var added = documentLinkManager.Link(row.ObjectId, referencesIsIncoming, out errorMessage);

                            if (added)
                                row.Referenced = true;

                            result.Add(added ? null : new AssetManagementException(errorMessage));
                        }
                        catch (MeridianAd.MeridianException me)
                        {
                            // A vault error on one row is recorded and the loop goes on; any other
                            // exception leaves the loop, skips the status pass and is logged and
                            // rethrown below.
                            logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_LinkFailed, me);

                            result.Add(new AssetManagementException(me.Message));
                        }
                    }
                }

                // Referenced changed for some rows, and the Ok, NotLinked and mismatch statuses
                // depend on it.
                this.RecalculateStatus();
                return result;
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_LinkFailed, ex);

                throw;
            }
        }

        IEnumerable<AssetManagementException> IAutoCadTagSynchronizerPresenter.Unlink(IList<AutoCadTagSynchronizerDataSet.TagRow> rows)
        {
            return (this as IAutoCadTagSynchronizerPresenter).Unlink(rows, null);
        }

        /// <summary>
        /// Like Link, but a row can contribute more than one entry: each non-null result returned
        /// by the link manager for that row is added separately.
        /// </summary>
        IEnumerable<AssetManagementException> IAutoCadTagSynchronizerPresenter.Unlink(IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IWin32Window hostWindow)
        {
            try
            {
                if (rows == null)
                {
                    throw new ArgumentNullException("rows");
                }

                var result = new List<AssetManagementException>(rows.Count());
                foreach (var row in rows)
                {
                    if (!row.Referenced)
                    {
                        result.Add(null);
                    }
                    else
                    {
                        try
                        {
                            // Each row is unlinked on its own with a one-element id list.
                            var unlinkResults = documentLinkManager.Unlink(new List<string>() { row.ObjectId }, referencesIsIncoming, false);

                            long errors = 0;
                            if (unlinkResults != null)
                            {
                                foreach (var unlinkResult in unlinkResults)
                                {
                                    if (unlinkResult != null)
                                    {
                                        result.Add(new AssetManagementException(unlinkResult.Message));
                                        errors++;
                                    }
                                }
                            }

                            // The row is marked unreferenced only when the manager reported no
                            // error for it; with errors it keeps Referenced and gets no null
                            // entry.
                            if (errors == 0)
                            {
                                row.Referenced = false;
                                result.Add(null);
                            }
                        }
                        catch (AssetManagementException ame)
                        {
                            // AssetManagementException from the manager is returned as is, while a
                            // vault error is wrapped with the unlink message.
                            logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_UnlinkFailed, ame);

                            result.Add(ame);
                        }
                        catch (MeridianAd.MeridianException me)
                        {
                            logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_UnlinkFailed, me);

                            result.Add(new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_UnlinkFailed, me));
                        }
                    }
                }

                this.RecalculateStatus();
                return result;
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_UnlinkFailed, ex);

                throw;
            }
        }

        /// <summary>
        /// Creates tag objects in batches of m_iMaxObjectsInTransaction rows. Each batch gets its
        /// own TagFactory, the results are copied back onto the rows, the batch is committed and
        /// the vault objects are fetched again before the next batch.
        /// </summary>
        IEnumerable<AssetManagementException> IAutoCadTagSynchronizerPresenter.CreateNewObjects(IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IWin32Window hostWindow)
        {
            var rowCount = rows.Count;
            var result = new List<AssetManagementException>(rowCount);

            try
            {
                if (rows == null)
                {
                    throw new ArgumentNullException("rows");
                }

                // intStart and intEnd bound the current batch as a half-open range [intStart,
                // intEnd).
                var intEnd = 0;
                var intStart = 0;
                // Starts null so the factory picks the folder for the first batch; later batches
                // reuse the folder id read back after each batch.
                string szDestFolderID = null;
                // A single enumerator spans all batches and is never reset, so the pairing loop
                // resumes at the first row of the next batch.
                var rowIntor = rows.GetEnumerator();

                // Example: 250 rows give the batches [0, 100), [100, 200) and [200, 250); 80 rows
                // give one batch [0, 80).
                if (rowCount > m_iMaxObjectsInTransaction)
                    intEnd += m_iMaxObjectsInTransaction;
                else
                    intEnd = rowCount;
                do
                {

                    // The factory is built with the current document, which ResetVaultObjects
                    // replaced after the previous commit, and is disposed before that batch is
                    // committed.
                    using (var tagFactory = new TagFactory(repository, hostWindow, settings, document, _services))
                    {
                        List<TagInfo> TagInfos = new List<TagInfo>();
                        IEnumerable<AssetManagementException> creationResults;
                        IEnumerable<MeridianAdServer.BCDocument> objectDocuments;
                        for (int i = intStart; i < intEnd; i++)
                        {
                            var row = rows[i];
                            // Only the tag id and type of each row are handed to the factory.
                            TagInfos.Add(new TagInfo() { Id = row.Id, Type = row.Type });
                        }

                        ((ITagFactory)tagFactory).SetFolderID(szDestFolderID);
                        // The pairing below assumes the returned documents and results follow the
                        // order of TagInfos.
                        objectDocuments = ((ITagFactory)tagFactory).CreateTags(TagInfos, out creationResults);
                        // Keeps the folder the factory used so the next batch creates its objects
                        // in the same place.
                        szDestFolderID = ((ITagFactory)tagFactory).GetFolderID();

                        ((ITagFactory)tagFactory).GetCurrentDocNumber();
                        try {
                            var intorDoc = objectDocuments.GetEnumerator();
                            var intorResult = creationResults.GetEnumerator();
                            var movenextResult = false;
                            bool movenextDoc;
                            var j = intStart;
                            // Walks rows, documents and results in step; each row takes the
                            // document and result at the same position.
                            while (rowIntor.MoveNext())
                            {
                                movenextDoc = intorDoc.MoveNext();
                                movenextResult = intorResult.MoveNext();

                                // When both sequences are exhausted the loop ends even though the
                                // row enumerator has already moved.
                                if (!movenextDoc && !movenextResult) break;

                                if (movenextDoc)
                                {
                                    // A null document for a row leaves the row's object columns
                                    // unchanged.
                                    if (intorDoc.Current != null)
                                        UpdateObjectInfo(rowIntor.Current, intorDoc.Current);
                                }

                                // A non-null result is the row's error; no result or a null result
                                // counts as success, and the row is then marked Referenced with a
                                // null entry.
                                if (movenextResult && intorResult.Current != null)
                                    result.Add(intorResult.Current);
                                else
                                {
                                    rowIntor.Current.Referenced = true;
                                    result.Add(null);
                                }
                                // Stops at the batch boundary so the shared enumerator is
                                // positioned at the next batch's first row.
                                if (++j >= intEnd) break;
                            }
                        }
                        catch
                        {
                        }

                        // The created documents were only needed to copy their data onto rows and
                        // are released before the commit.
                        foreach (var objectDocument in objectDocuments)
                        {
                            if (objectDocument != null && !objectDocument.IsDisposed)
                            {
                                objectDocument.Dispose();
                            }
                        }
                    }
                    // then commit transaction
                    CloseTransaction();
                    // True is needed because CloseTransaction disposed the objects held by the
                    // link manager and property collection.
                    ResetVaultObjects(true);

                    // The loop ends once a batch reached the last row; otherwise the next range is
                    // capped at rowCount.
                    if (intEnd >= rowCount) break;
                    intStart = intEnd;
                    intEnd += m_iMaxObjectsInTransaction;
                    if (intEnd > rowCount)
                        intEnd = rowCount;

                } while (true);
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectsCreationFailed, ex);

                throw;
            }

            // Rows that never got an entry receive null, so the result has at least rowCount
            // entries. No status pass runs here.
            for (int i = result.Count; i < rowCount; i++)
                result.Add(null);
            return result;
        }

        /// <summary>
        /// Opens the vault properties dialog for the row's object, then copies the object's id,
        /// name and tag properties back onto the row and recomputes all statuses.
        /// </summary>
        void IAutoCadTagSynchronizerPresenter.EditObject(AutoCadTagSynchronizerDataSet.TagRow row, IWin32Window hostWindow)
        {
            try
            {
                if (row == null)
                {
                    throw new ArgumentNullException("row");
                }

                var objectId = row.ObjectId;
                if (string.IsNullOrEmpty(objectId))
                {
                    throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_SelectedRowIsNotRelatedWithObject);
                }

                // The object is fetched through this presenter's repository and disposed when the
                // block ends.
                using (var fsObject = repository.GetFSObject(objectId))
                {
                    var objectDocument = fsObject as MeridianAdServer.BCDocument;
                    // An id that resolves to something other than a document is reported with the
                    // same message as a missing one.
                    if (objectDocument == null)
                    {
                        throw new AssetManagementException(
                                                String.Format(
                                                    AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_DocumentIsNotFoundInTheRepository,
                                                    objectId
                                                    )
                                                );
                    }

                    using (var serviceProvider = new MeridianAdClient.BCServiceProvider(repository,_services, hostWindow))
                    {
                        using (var propertiesDialog = new MeridianAdClient.BCPropertiesDialog(objectDocument, serviceProvider))
                        {
                            // The dialog is shown without its category and revision parts.
                            propertiesDialog.Options = MeridianAdClient.CommonDialogFlags.NoCategory
                                                     | MeridianAdClient.CommonDialogFlags.NoRevision;
                            propertiesDialog.ShowDialog(hostWindow);
                        }
                    }

                    // The row is refreshed however the dialog was closed; a changed tag id or type
                    // moves the row to another group.
                    UpdateObjectInfo(row, objectDocument);
                }
                this.RecalculateStatus();
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_ObjectEditFailed, ex);

                throw;
            }
        }

        void IAutoCadTagSynchronizerPresenter.UpdateHotspots(IWin32Window hostWindow)
        {
            try
            {
                // Wraps only AssetManagementException with the hotspot message; other exceptions
                // pass through after the private method has logged them.
                UpdateHotspots(hostWindow);
            }
            catch (AssetManagementException ame)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_HotspotsUpdateFailed, ame);

                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_HotspotsUpdateFailed, ame);
            }
        }

        #endregion

        /// <summary>
        /// Rebuilds the table in a fixed order: referenced objects, document tags, objects found by
        /// tag id, placeholder rows for tags without objects, then the rows are added to the table
        /// and statuses computed.
        /// </summary>
        private void RefreshTable(IWin32Window hostWindow)
        {
            // Cleared before the table check so no stale groups survive even when no table is set.
            ClearDictionaries();

            if (table == null) return;

            table.Rows.Clear();
            try
            {
                using (repository.Environment)
                {
                    // The search and reference queries need these definitions for their columns,
                    // so a missing collection stops the refresh.
                    if (propertyCollection.PropertyDefinitions == null)
                    {
                        logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotGetStoredPropertyDefCollection);

                        throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotGetStoredPropertyDefCollection);
                    }

                    // Referenced objects load first so LoadObjectsByTags can skip them by object
                    // id; only these rows get Referenced set to true during a refresh.
                    LoadReferencedObjects();

                    if (_fromText) // use text search
                        ExtractTagsFromDocumentText(documentTags, hostWindow);
                    else
                        ExtractTagsFromDocument(documentTags, hostWindow);

                    // Records every type the drawing holds per tag id, which the status pass uses
                    // to tell drawing-only, single-type and multi-type tags apart.
                    foreach (var tag in documentTags)
                    {
                        HashSet<string> documentTagTypes;
                        if (!documentTagTypesByTagId.TryGetValue(tag.Id, out documentTagTypes))
                        {
                            documentTagTypes = new HashSet<string>();
                            documentTagTypesByTagId[tag.Id] = documentTagTypes;
                        }
                        documentTagTypes.Add(tag.Type);
                    }

                    LoadObjectsByTags();

                    PopulateTagsFromDocument();

                    // Id and Type are written from the dictionary keys, so they match the group a
                    // row sits in. Example: with type comparison off, a Valve object for tag P-101
                    // that joined the existing Pump group gets Type Pump.
                    foreach (var tagIdTablesByType in tableRowsByTagTypeByTagId)
                    {
                        foreach (var tagTableGroup in tagIdTablesByType.Value)
                        {
                            foreach (var row in tagTableGroup.Value)
                            {
                                row.Id = tagIdTablesByType.Key;
                                row.Type = tagTableGroup.Key;
                                table.Rows.Add(row);
                            }
                        }
                    }

                    // Statuses need the complete groups, so they are computed after every row is
                    // in place.
                    this.RecalculateStatus();
                }
            }
            catch
            {
                // Any failure leaves an empty table rather than a partly filled one before
                // rethrowing.
                table.Rows.Clear();

                throw;
            }
        }

        private void ClearDictionaries()
        {
            // All four structures are rebuilt together; keeping one from an earlier refresh would
            // mix old rows into the new groups.
            documentTags.Clear();
            documentTagTypesByTagId.Clear();
            tableRowsByTagTypeByTagId.Clear();
            tableRowByObjectId.Clear();
        }

        /// <summary>
        /// Adds one row per vault object the drawing already references, with Referenced true,
        /// grouped by the tag id and type read from the query columns.
        /// </summary>
        private void LoadReferencedObjects()
        {
            // AutoProperties has four members, so propertyCount is 4: the tag id is read from
            // column 4 and the tag type from column 5, right after the four fixed columns.
            var propertyCount = Enum.GetValues(typeof(AutoProperties)).Length;

            var referencedDocuments = Utilities.GetReferencedDocuments(repository,
                                                                       document.Name,
                                                                       docRefType,
                                                                       new List<MeridianAdServer.BCDocumentType>() { tagDocumentType },
                                                                       referencesIsIncoming,
                                                                       propertyCollection.PropertyDefinitions);
            if (referencedDocuments != null)
            {
                try
                {
                    foreach (var values in referencedDocuments.GetMultipleRowColumns(0, -1))
                    {
                        // Column positions come from AutoProperties; the property definitions
                        // passed to the query must keep that layout.
                        var objectId = values[(int)AutoProperties.ObjectId].ToString();
                        var row = table.NewTagRow();
                        row.ObjectId = objectId;
                        // The indexer replaces any earlier entry with the same object id instead
                        // of throwing.
                        tableRowByObjectId[objectId] = row;
                        row.ObjectName = values[(int)AutoProperties.DisplayName].ToString();
                        row.Referenced = true;

                        var tagId = values[propertyCount].ToString();
                        Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagGroups;
                        if (tableRowsByTagTypeByTagId.ContainsKey(tagId))
                        {
                            tagGroups = tableRowsByTagTypeByTagId[tagId];
                        }
                        else
                        {
                            tagGroups = new Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>>(StringComparer.OrdinalIgnoreCase);
                            tableRowsByTagTypeByTagId[tagId] = tagGroups;
                        }

                        var tagIndication = values[propertyCount + 1].ToString();
                        IList<AutoCadTagSynchronizerDataSet.TagRow> tagGroupMembers;
                        // Example: tag P-101 already has a Pump group and this object is a Valve.
                        // With type comparison on, a new Valve group is opened; with it off, the
                        // object joins the Pump group.
                        if (tagGroups.ContainsKey(tagIndication))
                        {
                            tagGroupMembers = tagGroups[tagIndication];
                        }
                        // if tagIndications are not included in skin file for TextSearch
                        //  we "add" tags to the first "indication" group available
                        else if (!_IncludeTagTypeInComparison && tagGroups.Count >= 1)
                        {
                            // Takes whichever group the dictionary yields first.
                            tagGroupMembers = tagGroups.Values.First();
                        }
                        else
                        {
                            tagGroupMembers = new List<AutoCadTagSynchronizerDataSet.TagRow>();
                            tagGroups[tagIndication] = tagGroupMembers;
                        }
                        tagGroupMembers.Add(row);
                    }
                }
                finally
                {
                    // The query result is released even when reading a row throws.
                    if (!referencedDocuments.IsDisposed)
                    {
                        referencedDocuments.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Adds rows for vault objects of the tag document type whose tag id appears in the
        /// drawing, except objects already loaded as references.
        /// </summary>
        private void LoadObjectsByTags()
        {
            var propertyCount = Enum.GetValues(typeof(AutoProperties)).Length;

            // Distinct here uses the default string comparer, so ids differing only in case are
            // all sent to the search.
            var tagIds = documentTags.Select(p => p.Id).Distinct();

            // With no document tags the search is skipped, since a query with no id filters has
            // nothing to match.
            if (tagIds.Count() > 0)
                foreach (var values in GetObjectsByTagIds(tagIds, propertyCollection.PropertyDefinitions).GetMultipleRowColumns(0, -1))
                {
                    var objectId = (string)values[(int)AutoProperties.ObjectId];

                    // Objects already loaded by LoadReferencedObjects are skipped, so each object
                    // has at most one row.
                    if (!tableRowByObjectId.ContainsKey(objectId))
                    {
                        var row = table.NewTagRow();
                        row.ObjectId = objectId;
                        // Add is safe here because the ContainsKey check above excludes
                        // duplicates.
                        tableRowByObjectId.Add(row.ObjectId, row);
                        row.ObjectName = values[(int)AutoProperties.DisplayName].ToString();

                        var tagId = values[propertyCount].ToString();
                        Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagGroups = null;
                        if (tableRowsByTagTypeByTagId.ContainsKey(tagId))
                        {
                            tagGroups = tableRowsByTagTypeByTagId[tagId];
                        }
                        else
                        {
                            tagGroups = new Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>>(StringComparer.OrdinalIgnoreCase);
                            tableRowsByTagTypeByTagId[tagId] = tagGroups;
                        }

                        // Grouping follows the same three rules as in LoadReferencedObjects:
                        // existing type group, else the first group when types are not compared,
                        // else a new group.
                        var tagIndication = values[propertyCount + 1].ToString();


                        IList<AutoCadTagSynchronizerDataSet.TagRow> tagGroupMembers;
                        if (tagGroups.ContainsKey(tagIndication))
                        {
                            tagGroupMembers = tagGroups[tagIndication];
                        }
                        else if (!_IncludeTagTypeInComparison && tagGroups.Count >= 1)
                        {
                            tagGroupMembers = tagGroups.Values.First();
                        }
                        else
                        {
                            tagGroupMembers = new List<AutoCadTagSynchronizerDataSet.TagRow>();
                            tagGroups[tagIndication] = tagGroupMembers;
                        }

                        tagGroupMembers.Add(row);
                    }
                }
        }

        /// <summary>
        /// Makes sure every document tag has a group and marks all rows in that group as present in
        /// the file.
        /// </summary>
        private void PopulateTagsFromDocument()
        {
            foreach (var tag in documentTags)
            {
                Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagGroups;
                if (tableRowsByTagTypeByTagId.ContainsKey(tag.Id))
                {
                    tagGroups = tableRowsByTagTypeByTagId[tag.Id];
                }
                else
                {
                    tagGroups = new Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>>(StringComparer.OrdinalIgnoreCase);
                    tableRowsByTagTypeByTagId[tag.Id] = tagGroups;
                }

                IList<AutoCadTagSynchronizerDataSet.TagRow> tagGroupMembers;
                if (tagGroups.ContainsKey(tag.Type))
                {
                    tagGroupMembers = tagGroups[tag.Type];
                }
                // if tagIndications are not included in skin file for TextSearch
                //  we "add" tags to the first "indication" group available
                else if (!_IncludeTagTypeInComparison && tagGroups.Count >= 1)
                {
                    tagGroupMembers = tagGroups.Values.First();
                }
                else
                {
                    tagGroupMembers = new List<AutoCadTagSynchronizerDataSet.TagRow>();
                    tagGroups[tag.Type] = tagGroupMembers;
                }

                // A group with no vault object gets one placeholder row with no object id; a
                // repeated document tag with the same id and type finds this row and adds no
                // second one.
                if (tagGroupMembers.Count <= 0)
                {
                    tagGroupMembers.Add(table.NewTagRow());
                }

                // Every object row in the matching group counts as found in the drawing, which the
                // status logic relies on.
                foreach (var tagGroupMember in tagGroupMembers)
                {
                    tagGroupMember.ExistsInFile = true;
                }
            }
        }

        /// <summary>
        /// Returns null on success and also when the user cancels, with userAborted telling them
        /// apart; an AssetManagementException is returned rather than thrown, while other
        /// exceptions propagate.
        /// </summary>
        private AssetManagementException CreateNewObject(AutoCadTagSynchronizerDataSet.TagRow row,
                                                        string documentTypeName,
                                                        MeridianAdServer.BCFolder folder,
                                                        IWin32Window hostWindow,
                                                        ref MeridianAdClient.NewDocFlags newDocFlags,
                                                        out bool userAborted)
        {
            if (row == null)
            {
                throw new ArgumentNullException("row");
            }
            userAborted = false;
            try
            {
                var objectDocument = CreateNewObjectDocument(row.Id, row.Type, folder, hostWindow, ref newDocFlags);

                // CreateNewObjectDocument returns null only after a swallowed cancellation, so
                // null here means the user aborted.
                if (objectDocument == null)
                {
                    userAborted = true;
                }
                else
                {
                    // The new document is disposed once its id, name and tag properties are copied
                    // onto the row.
                    using (objectDocument)
                    {
                        UpdateObjectInfo(row, objectDocument);
                        row.Referenced = true;
                    }
                }
                return null;
            }
            catch (AssetManagementException ame)
            {
                return ame;
            }
        }

        /// <summary>
        /// Creates a tag object document in folder, fills its tag id and type, runs the
        /// new-document wizard and links it to the drawing. Cancelling the wizard deletes the
        /// document and returns null; other failures throw.
        /// </summary>
        private MeridianAdServer.BCDocument CreateNewObjectDocument(string tagId,
                                                                     string tagType,
                                                                     MeridianAdServer.BCFolder folder,
                                                                     IWin32Window hostWindow,
                                                                     ref MeridianAdClient.NewDocFlags newDocFlags)
        {
            // Set only when the wizard throws, and read by the outer catch to decide whether to
            // swallow the failure.
            var userAborted = false;

            var result = folder.NewDocument(tagDocumentType);
            try
            {
                try
                {
                    try
                    {
                        // A failed submit is only logged; the properties, wizard and link steps
                        // still run.
                        Utilities.SubmitWorkingCopy(result, string.Empty);
                    }
                    catch (MeridianAd.MeridianException me)
                    {
                        logger.Error(
                            String.Format(
                                AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectSubmitFailed,
                                result.Name
                                ), me);
                    }

                    // Empty id or type values are not written, so the property keeps whatever the
                    // document type gives it.
                    if (!string.IsNullOrEmpty(tagId))
                    {
                        repository.SavePropertyValue(result, (string)settings.tagSet.idProperty, tagId);
                    }
                    if (!string.IsNullOrEmpty(tagType))
                    {
                        repository.SavePropertyValue(result, (string)settings.tagSet.objectIndicationProperty, tagType);
                    }

                    using (var ServiceProvider = new MeridianAdClient.BCServiceProvider(repository, _services, hostWindow))
                    {
                        using (var objectExtender = new MeridianAdClient.BCObjectExtender(result, ServiceProvider, hostWindow))
                        {
                            try
                            {
                                // The flags returned by the wizard replace the caller's, so
                                // repeated creations can carry the user's wizard choices forward.
                                newDocFlags = objectExtender.RunNewWizard(NewTagDocumentName, null, newDocFlags);
                            }
                            catch (MeridianAd.MeridianException)
                            {
                                // A vault error from the wizard counts as a cancellation;
                                // rethrowing sends it through the delete path below.
                                userAborted = true;
                                throw;
                            }
                        }
                    }

                    string errorMessage;
                    // A refused link throws an AssetManagementException whose message is the link
                    // failure text, a line break and the manager's reason. The inner catch handles
                    // only vault errors, so the new document is not deleted in this case.
                    if (!documentLinkManager.Link(result.ID, referencesIsIncoming, out errorMessage))
                    {
                        throw new AssetManagementException(
                                                new StringBuilder(
                                                    AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_LinkFailed)
                                                    .AppendLine()
                                                    .Append(errorMessage)
                                                    .ToString()
                                                );
                    }
                }
                catch (MeridianAd.MeridianException me)
                {
                    // Any vault error from the wizard or the property writes reaches here: the new
                    // document is deleted from the folder and the failure wrapped.
                    logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectCreationFailed, me);

                    try
                    {
                        // A failing delete is logged only, so the creation failure below is still
                        // the one reported.
                        folder.DeleteFSObjectWithID(result.ID);
                    }
                    catch (MeridianAd.MeridianException mee)
                    {
                        logger.Error(
                            String.Format(
                                AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectDeleteFailed,
                                    result.Name
                                ), mee);
                    }

                    throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectCreationFailed, me);
                }
            }
            catch
            {
                // Every failure path disposes the half-made document before deciding whether to
                // rethrow.
                if (result != null)
                {
                    result.Dispose();
                    result = null;
                }

                // A cancellation is swallowed here and the method returns null; every other
                // failure is rethrown.
                if (!userAborted)// exception filter is not supported in current .net version
                {
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// Copies the object's id and display name onto the row and reads its tag id and type
        /// properties; when either differs from the row, the row is moved to the group for the new
        /// values.
        /// </summary>
        private void UpdateObjectInfo(AutoCadTagSynchronizerDataSet.TagRow row, MeridianAdServer.BCDocument objectDocument)
        {
            if (row == null)
            {
                throw new ArgumentNullException("row");
            }
            if (objectDocument == null)
            {
                throw new ArgumentNullException("objectDocument");
            }

            row.ObjectId = objectDocument.ID;
            row.ObjectName = objectDocument.DisplayName;
            var value = repository.LoadPropertyValue(objectDocument, (string)settings.tagSet.idProperty, MeridianAdServer.PropertyDefFlags.NameAsLabel);
            // A DBNull property value becomes null.
            var id = (string)(value is DBNull ? null : value);
            value = repository.LoadPropertyValue(objectDocument, (string)settings.tagSet.objectIndicationProperty, MeridianAdServer.PropertyDefFlags.NameAsLabel);
            var indication = (string)(value is DBNull ? null : value);
            // The comparison is ordinal and case-sensitive. Example: a row with Id P-101 whose
            // object now stores p-101 is moved, even though the ignore-case dictionaries treat
            // both as the same key.
            if (id != row.Id || indication != row.Type)
            {
                RemoveObjectRowFromDictionaries(row);
                row.Id = id;
                row.Type = indication;
                AddRowToDictionaries(row);
            }
        }

        /// <summary>
        /// Takes an object row out of its group; the row itself stays in the table. Row.Id and
        /// row.Type must name an existing group, or the indexers throw KeyNotFoundException.
        /// </summary>
        private void RemoveObjectRowFromDictionaries(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            var tagGroups = tableRowsByTagTypeByTagId[row.Id];
            var tagGroupMembers = tagGroups[row.Type];
            // if the original tag does exists in the file we have to leave a row for it
            if (tagGroupMembers.Count == 1 
                && documentTagTypesByTagId.ContainsKey(row.Id)
                && documentTagTypesByTagId[row.Id].Contains(row.Type))
            {
                var fileTag = table.NewTagRow();
                fileTag.Id = row.Id;
                fileTag.Type = row.Type;
                fileTag.ExistsInFile = true;
                table.AddTagRow(fileTag);
            }
            tagGroupMembers.Remove(row);
            // Empty type groups are dropped; an empty tag id entry is removed later by
            // RecalculateStatus(string).
            if (tagGroupMembers.Count <= 0)
            {
                tagGroups.Remove(row.Type);
            }
        }

        /// <summary>
        /// Files a row under its current Id and Type, creating missing groups. Both values must be
        /// non-null, since the dictionary lookups throw ArgumentNullException on a null key.
        /// </summary>
        private void AddRowToDictionaries(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            // ExistsInFile is recomputed from the drawing's tag list because the row may have
            // moved to a type the drawing does not contain.
            row.ExistsInFile = documentTagTypesByTagId.ContainsKey(row.Id) && documentTagTypesByTagId[row.Id].Contains(row.Type);

            Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagGroups;
            if (!tableRowsByTagTypeByTagId.TryGetValue(row.Id, out tagGroups))
            {
                tagGroups = new Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>>(StringComparer.OrdinalIgnoreCase);
                tableRowsByTagTypeByTagId.Add(row.Id, tagGroups);
            }

            IList<AutoCadTagSynchronizerDataSet.TagRow> tagGroupMembers;
            if (!tagGroups.TryGetValue(row.Type, out tagGroupMembers))
            {
                tagGroupMembers = new List<AutoCadTagSynchronizerDataSet.TagRow>();
                tagGroups.Add(row.Type, tagGroupMembers);
            }

            // A lone member without an object id is the placeholder for a drawing-only tag; it is
            // deleted from the table and the group so the real object row replaces it.
            if (tagGroupMembers.Count == 1)
            {
                var placeholderRow = tagGroupMembers.First();
                if (placeholderRow.IsObjectIdNull() || String.IsNullOrEmpty(placeholderRow.ObjectId))
                {
                    placeholderRow.Delete();
                    // AcceptChanges after Delete removes the row from the table instead of leaving
                    // it in the Deleted state.
                    placeholderRow.AcceptChanges();
                    tagGroupMembers.Clear();
                }
            }

            tagGroupMembers.Add(row);
        }

        /// <summary>
        /// Recomputes every group's status from the dictionaries; rows that sit only in the table
        /// and not in a group keep their previous status.
        /// </summary>
        private void RecalculateStatus()
        {
            // The keys are copied first because RecalculateStatus(string) can remove tag id
            // entries while this loop runs.
            foreach (var tagId in tableRowsByTagTypeByTagId.Keys.ToArray())
            {
                RecalculateStatus(tagId);
            }
        }

        private void RecalculateStatus(string tagId)
        {
            Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagRowsByTagType;
            if (tableRowsByTagTypeByTagId.TryGetValue(tagId, out tagRowsByTagType))
            {
                RecalculateStatus(tagId, tagRowsByTagType);

                // A tag id left with no groups, for example after its placeholders were deleted,
                // is removed from the dictionary.
                if (tagRowsByTagType.Count <= 0)
                {
                    tableRowsByTagTypeByTagId.Remove(tagId);
                }
            }
        }

        /// <summary>
        /// Picks the rule set from how many types the drawing holds for this id: none means the tag
        /// exists only in the vault, one and several have their own methods.
        /// </summary>
        private void RecalculateStatus(string tagId, Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            HashSet<string> documentTagTypesForTagId;
            if (!documentTagTypesByTagId.TryGetValue(tagId, out documentTagTypesForTagId) || documentTagTypesForTagId.Count < 1)
            {
                RecalculateStatusTagIdExistsOnlyInVault(tagId, tagIdRowsByTagType);
            }
            else
            {
                if (documentTagTypesForTagId.Count == 1)
                {
                    RecalculateStatusSingleDocumentTagType(tagId, documentTagTypesForTagId.First(), tagIdRowsByTagType);
                }
                else
                {
                    RecalculateStatusMultiDocumentTagType(tagId, documentTagTypesForTagId, tagIdRowsByTagType);
                }
            }
        }

        /// <summary>
        /// Drops placeholder rows, since no drawing tag backs them, then marks each remaining
        /// object row CoercedReference when referenced and OnlyInVault otherwise.
        /// </summary>
        private void RecalculateStatusTagIdExistsOnlyInVault(string tagId, Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            List<string> emptyTagGroups = new List<string>();
            foreach (var tagRowGroup in tagIdRowsByTagType)
            {
                // Iterates backwards so RemoveAt does not skip the element that moves into the
                // freed index.
                for (int i = tagRowGroup.Value.Count - 1; i >= 0; i--)
                {
                    var row = tagRowGroup.Value[i];
                    if (row.IsObjectIdNull() || String.IsNullOrEmpty(row.ObjectId))
                    {
                        row.Delete();
                        row.AcceptChanges();
                        tagRowGroup.Value.RemoveAt(i);
                    }
                }
                if (tagRowGroup.Value.Count <= 0)
                {
                    emptyTagGroups.Add(tagRowGroup.Key);
                }
            }
            // Empty groups are collected first and removed afterwards, since a dictionary cannot
            // change while it is being enumerated.
            foreach (var emptyTagGroup in emptyTagGroups)
            {
                tagIdRowsByTagType.Remove(emptyTagGroup);
            }

            foreach (var tagRowGroup in tagIdRowsByTagType)
            {
                foreach (var row in tagRowGroup.Value)
                {
                    SetStatus(row.Referenced ? TagSyncTagStatus.CoercedReference : TagSyncTagStatus.OnlyInVault, row);
                }
            }
        }

        /// <summary>
        /// With one drawing type and one group, that group is rated on its own; its key is not
        /// compared with the drawing type. With several groups, the group named by the drawing type
        /// is rated as the match and every other group as a mismatch.
        /// </summary>
        private void RecalculateStatusSingleDocumentTagType(string tagId, string documentTagType, Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            if (tagIdRowsByTagType.Keys.Count == 1)
            {
                var tagRowGroup = tagIdRowsByTagType.First();
                RecalculateStatusSingleDocumentTagTypeSingleObjectTagType(tagRowGroup.Value);
            }
            else
            {
                // The indexer expects a group keyed by the drawing type, which
                // PopulateTagsFromDocument creates while type comparison is on.
                var documnetTables = tagIdRowsByTagType[documentTagType];
                bool objectWithMatchedTypeExists;
                RecalculateStatusSingleDocumentTypeMatchedObjectTagType(documnetTables, out objectWithMatchedTypeExists);
                // Each group other than the drawing type's holds objects of another type, so all
                // its rows get a mismatch status.
                foreach (var tagRowGroup in tagIdRowsByTagType.Where(p => p.Key != documentTagType))
                {
                    RecalculateStatusSingleDocumentTagTypeMismatchedObjectTagType(tagRowGroup.Value);
                }
            }
        }

        /// <summary>
        /// Rates the only group of a tag whose drawing type is also single.
        /// </summary>
        private void RecalculateStatusSingleDocumentTagTypeSingleObjectTagType(IList<AutoCadTagSynchronizerDataSet.TagRow> rows)
        {
            // Only one object type exists for the tag in vault and document is searched for the same type
            if (rows.Count == 1 && (rows.First().IsObjectIdNull() || String.IsNullOrEmpty(rows.First().Id)))
            {
                // Example: tag P-101 in the drawing with no vault object leaves one placeholder
                // row, which becomes OnlyInDocument and so qualifies for creating a new object.
                SetStatus(TagSyncTagStatus.OnlyInDocument, rows.First());
            }
            else
            {
                // Object rows are Ok when the drawing already references them and NotLinked when
                // it does not.
                foreach (var row in rows)
                {
                    SetStatus(row.Referenced ? TagSyncTagStatus.Ok : TagSyncTagStatus.NotLinked, row);
                }
            }
        }

        /// <summary>
        /// Rates the group whose type equals the drawing's type, when other type groups exist too.
        /// </summary>
        private void RecalculateStatusSingleDocumentTypeMatchedObjectTagType(IList<AutoCadTagSynchronizerDataSet.TagRow> rows,
                                                                             out bool objectWithMatchedTypeExists)
        {
            // A single row without an object id is the placeholder: the drawing's type has no
            // vault object while other types do. Example: P-101 is Pump in the drawing but the
            // vault holds only a Valve object, so the Pump placeholder gets MismatchFound.
            objectWithMatchedTypeExists = rows.Count > 1 || (!rows.First().IsObjectIdNull() && !String.IsNullOrEmpty(rows.First().ObjectId));
            if (!objectWithMatchedTypeExists)
            {
                var row = rows.First();
                SetStatus(TagSyncTagStatus.MismatchFound, row);
            }
            else
            {
                foreach (var row in rows)
                {
                    SetStatus(row.Referenced ? TagSyncTagStatus.Ok : TagSyncTagStatus.NotLinked, row);
                }
            }
        }

        /// <summary>
        /// Objects whose type differs from the drawing's are MismatchReferenced when the drawing
        /// already links them and MismatchFound otherwise.
        /// </summary>
        private void RecalculateStatusSingleDocumentTagTypeMismatchedObjectTagType(IList<AutoCadTagSynchronizerDataSet.TagRow> rows)
        {
            foreach (var row in rows)
            {
                SetStatus(row.Referenced ? TagSyncTagStatus.MismatchReferenced : TagSyncTagStatus.MismatchFound, row);
            }
        }

        /// <summary>
        /// Counts type groups that hold a real object, judged by each group's first row, stopping
        /// at two since only zero, one or more matter.
        /// </summary>
        private void RecalculateStatusMultiDocumentTagType(string tagId, HashSet<string> documentTagTypesForTagId, Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            var objectsFoundCount = 0;
            string objectTagType = null;
            foreach (var tableRowsByTagType in tagIdRowsByTagType)
            {
                IList<AutoCadTagSynchronizerDataSet.TagRow> rows = tableRowsByTagType.Value;

                // A group whose first row has no object id is a placeholder and does not count.
                if (rows.Count > 0 && !rows.First().IsObjectIdNull() && !String.IsNullOrEmpty(rows.First().ObjectId))
                {
                    objectTagType = tableRowsByTagType.Key;
                    objectsFoundCount++;

                    if (objectsFoundCount > 1)
                        break;
                }

            }
            // No group counted, so every row shows OnlyInDocument.
            if (objectsFoundCount == 0)
            {
                RecalculateStatusMultiDocumentTagTypeObjectNotExists(tagIdRowsByTagType);
            }
            else if (objectsFoundCount == 1)
            {
                RecalculateStatusMultiDocumentTagTypeSingleObjectTagType(documentTagTypesForTagId, objectTagType, tagIdRowsByTagType);
            }
            else
            {
                RecalculateStatusMultiDocumentTagTypeMultiObjectTagType(tagIdRowsByTagType);
            }
        }

        private void RecalculateStatusMultiDocumentTagTypeObjectNotExists(Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            foreach (var tagRowGroup in tagIdRowsByTagType)
            {
                foreach (var row in tagRowGroup.Value)
                {
                    SetStatus(TagSyncTagStatus.OnlyInDocument, row);
                }
            }
        }

        /// <summary>
        /// When the single object type is one of the drawing's types, that group gets Ok or
        /// NotLinked and the remaining groups, which hold placeholders, get MismatchFound;
        /// otherwise every row gets a mismatch status.
        /// </summary>
        private void RecalculateStatusMultiDocumentTagTypeSingleObjectTagType(HashSet<string> documentTagTypesForTagId,
                                                                              string objectTagType,
                                                                              Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            if (documentTagTypesForTagId.Contains(objectTagType))
            {
                foreach (var tagRowGroup in tagIdRowsByTagType)
                {
                    // Compares keys with ==, which is case-sensitive, while the group dictionary
                    // itself ignores case.
                    if (tagRowGroup.Key == objectTagType)
                    {
                        foreach (var row in tagRowGroup.Value)
                        {
                            SetStatus(row.Referenced ? TagSyncTagStatus.Ok : TagSyncTagStatus.NotLinked, row);
                        }
                    }
                    else
                    {
                        foreach (var row in tagRowGroup.Value)
                        {
                            SetStatus(TagSyncTagStatus.MismatchFound, row);
                        }
                    }
                }
            }
            else
            {
                foreach (var tagRowGroup in tagIdRowsByTagType)
                {
                    foreach (var row in tagRowGroup.Value)
                    {
                        SetStatus(row.Referenced ? TagSyncTagStatus.MismatchReferenced : TagSyncTagStatus.MismatchFound, row);
                    }
                }
            }
        }

        /// <summary>
        /// Objects of two or more types under one tag id cannot all match, so every row is a
        /// mismatch, MismatchReferenced for those the drawing links.
        /// </summary>
        private void RecalculateStatusMultiDocumentTagTypeMultiObjectTagType(Dictionary<string, IList<AutoCadTagSynchronizerDataSet.TagRow>> tagIdRowsByTagType)
        {
            foreach (var tagRowGroup in tagIdRowsByTagType)
            {
                foreach (var row in tagRowGroup.Value)
                {
                    SetStatus(row.Referenced ? TagSyncTagStatus.MismatchReferenced : TagSyncTagStatus.MismatchFound, row);
                }
            }
        }

        /// <summary>
        /// Derives a status from one row's own flags. In the file with an object: Ok or NotLinked.
        /// In the file without an object: OnlyInDocument, or Error when it is marked referenced.
        /// Not in the file with an object: CoercedReference or OnlyInVault. Neither: Error. The row
        /// is returned for chaining.
        /// </summary>
        private static AutoCadTagSynchronizerDataSet.TagRow RecalculateStatus(AutoCadTagSynchronizerDataSet.TagRow row)
        {
            if (row == null)
            {
                throw new ArgumentNullException("row");
            }

            SetStatus(row.ExistsInFile
                        ? (!row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId))
                            ? (row.Referenced ? TagSyncTagStatus.Ok : TagSyncTagStatus.NotLinked)
                            : (!row.Referenced ? TagSyncTagStatus.OnlyInDocument : TagSyncTagStatus.Error)
                        : (!row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId))
                            ? (row.Referenced ? TagSyncTagStatus.CoercedReference : TagSyncTagStatus.OnlyInVault)
                            : TagSyncTagStatus.Error,
                      row);

            return row;
        }

        /// <summary>
        /// Writes both the numeric status, which IsRowApplicableForCreateNewObjects tests, and its
        /// localized text for display.
        /// </summary>
        private static void SetStatus(TagSyncTagStatus status, AutoCadTagSynchronizerDataSet.TagRow row)
        {
            row.StatusNumber = (byte)status;
            row.Status = TagStatusToString(status);
        }

        /// <summary>
        /// Maps each status to its localized text; any value outside the enum falls back to the
        /// Error text.
        /// </summary>
        private static string TagStatusToString(TagSyncTagStatus status)
        {
            switch (status)
            {
                case TagSyncTagStatus.NotDefined:
                    return AssetManagement_Models.TagStatus_NotDefined;
                case TagSyncTagStatus.Ok:
                    return AssetManagement_Models.TagStatus_Ok;
                case TagSyncTagStatus.CoercedReference:
                    return AssetManagement_Models.TagStatus_CoercedReference;
                case TagSyncTagStatus.NotLinked:
                    return AssetManagement_Models.TagStatus_NotLinked;
                case TagSyncTagStatus.OnlyInDocument:
                    return AssetManagement_Models.TagStatus_OnlyInDocument;
                case TagSyncTagStatus.OnlyInVault:
                    return AssetManagement_Models.TagStatus_OnlyInVault;
                case TagSyncTagStatus.MismatchFound:
                    return AssetManagement_Models.TagStatus_MismatchFound;
                case TagSyncTagStatus.MismatchReferenced:
                    return AssetManagement_Models.TagStatus_MismatchReferenced;
                case TagSyncTagStatus.Error:
                default:
                    return AssetManagement_Models.TagStatus_Error;
            }
        }

        /// <summary>
        /// Reads the tags of the local copy of the drawing through the COM tag extractor into
        /// receiver, releasing each COM object as soon as it is no longer needed.
        /// </summary>
        private void ExtractTagsFromDocument(IList<TagInfo> receiver, IWin32Window hostWindow)
        {
            if (receiver == null)
            {
                throw new ArgumentNullException("receiver");
            }
            ICTags.IcTagExtractor tagExtractor;
            try
            {
                // A failure to create the COM object is reported with its own message and never
                // reaches the outer catch below, so it is logged once.
                tagExtractor = new ICTags.IcTagExtractorClass();
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotLoadIcTagExtractor, ex);

                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotLoadIcTagExtractor, ex);
            }
            try
            {
                try
                {
                    // Cleared first so a failed extraction does not leave tags from an earlier run
                    // in the list.
                    receiver.Clear();

                    string documentPath;
                    using (var serviceProvider = new MeridianAdClient.BCServiceProvider(repository, _services, hostWindow))
                    {
                        using (var documentUI = new MeridianAdClient.BCDocumentUI(document, serviceProvider))
                        {
                            // The extractor works on a file path, so the drawing's local location
                            // is obtained through the document UI wrapper.
                            documentPath = documentUI.Location();
                        }
                    }
                    var openResultCode = tagExtractor.Open(documentPath);
                    if (openResultCode != ICTags.ictResultCode.ictResult_Ok)
                    {
                        throw new AssetManagementException(ICTagExractorResultCodeToMessage(openResultCode));
                    }

                    // Starts as GenericError so a call that never sets the code is treated as a
                    // failure.
                    var tagListResultCode = ICTags.ictResultCode.ictResult_GenericError;
                    ICTags.IIcTagCollection tagCollection = tagExtractor.get_TagCollection(ref tagListResultCode);
                    try
                    {

                        // Ok, ObjDataNotFound and ObjNotFound are all accepted, so a drawing
                        // without tag data yields no tags rather than an error; every other code
                        // throws with its mapped message.
                        switch (tagListResultCode)
                        {
                            case ICTags.ictResultCode.ictResult_Ok:
                            case ICTags.ictResultCode.ictResult_ObjDataNotFound:
                                break;
                            default:
                                if (tagListResultCode != ICTags.ictResultCode.ictResult_ObjNotFound)
                                {
                                    throw new AssetManagementException(ICTagExractorResultCodeToMessage(tagListResultCode));
                                }
                                break;
                        }

                        var fromIndex = tagCollection.LowBound; // Do not use 0 by default!
                        // Example: LowBound 1 and Count 3 give indexes 1 to 3; a Count of 0 makes
                        // toIndex less than fromIndex, so the loop body never runs.
                        var toIndex = fromIndex + tagCollection.Count - 1;
                        for (int i = fromIndex; i <= toIndex; i++)
                        {
                            ICTags.IIcTag tag = tagCollection[i];
                            try
                            {
                                receiver.Add(new TagInfo() { Id = tag.Tag, Type = tag.TagType });
                            }
                            finally
                            {
                                // ReleaseComObject returns the remaining reference count, so the
                                // loop releases until it reaches zero; IsComObject keeps the call
                                // from being made on a non-COM object.
                                while (Marshal.IsComObject(tag) && Marshal.ReleaseComObject(tag) > 0)
                                {
                                }
                                tag = null;
                            }
                        }
                    }
                    finally
                    {
                        while (Marshal.IsComObject(tagCollection) && Marshal.ReleaseComObject(tagCollection) > 0)
                        {
                        }
                        tagCollection = null;
                    }
                }
                finally
                {
                    // The extractor is released whether extraction succeeded or failed.
                    while (Marshal.IsComObject(tagExtractor) && Marshal.ReleaseComObject(tagExtractor) > 0)
                    {
                    }
                    tagExtractor = null;
                }
            }
            catch (Exception ex)
            {
                // Every failure after the extractor was created is logged with the extraction
                // message and rethrown unchanged.
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotExtractTagsFromFile, ex);

                throw;
            }
        }

        /// <summary>
        /// Finds tags by running the configured regular expression over the drawing's text;
        /// receiver is cleared even when no expression is set.
        /// </summary>
        private void ExtractTagsFromDocumentText(IList<TagInfo> receiver, IWin32Window hostWindow)
        {
            if (receiver == null)
            {
                throw new ArgumentNullException("receiver");
            }

            try
            {
                receiver.Clear();

                string expression = settings.textsearchSet.regularexpression;
                // An empty expression means text search is not configured, so the drawing yields
                // no tags.
                if (!String.IsNullOrEmpty(expression))
                {
                    using (var serviceProvider = new MeridianAdClient.BCServiceProvider(repository, _services, hostWindow))
                    {
                        using (var TextExtractionInterface = new MeridianAdClient.BCDocumentUI(document, serviceProvider))
                        {
                            // Each match becomes a tag id with the fixed type TextTag, so all text
                            // tags share one type for grouping.
                            foreach (object result in (TextExtractionInterface.UnderlyingObject as _IAMDocumentUIText).ExtractTags(expression) as object[])
                                receiver.Add(new TagInfo() { Id = result.ToString(), Type = "TextTag" });
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotExtractTagsFromFile, ex);

                throw;
            }
        }

        /// <summary>
        /// Opens the local copy of the drawing with the tag extractor and asks it to build its
        /// hotspot list, releasing the COM object afterwards.
        /// </summary>
        private void UpdateHotspots(IWin32Window hostWindow)
        {
            ICTags.IcTagExtractor tagExtractor;
            try
            {
                tagExtractor = new ICTags.IcTagExtractorClass();
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotLoadIcTagExtractor, ex);

                throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotLoadIcTagExtractor, ex);
            }
            try
            {
                try
                {
                    string documentPath;
                    using (var serviceProvider = new MeridianAdClient.BCServiceProvider(repository, _services, hostWindow))
                    {
                        using (var documentUI = new MeridianAdClient.BCDocumentUI(document, serviceProvider))
                        {
                            documentPath = documentUI.Location();
                        }
                    }
                    var openResultCode = tagExtractor.Open(documentPath);
                    if (openResultCode != ICTags.ictResultCode.ictResult_Ok)
                    {
                        throw new AssetManagementException(ICTagExractorResultCodeToMessage(openResultCode));
                    }

                    // Hotspot creation must return Ok; any other code throws with its mapped
                    // message.
                    var hotSpotCreateResultCode = tagExtractor.CreateHotSpotList();
                    if (hotSpotCreateResultCode != ICTags.ictResultCode.ictResult_Ok)
                    {
                        throw new AssetManagementException(ICTagExractorResultCodeToMessage(hotSpotCreateResultCode));
                    }
                }
                finally
                {
                    while (Marshal.IsComObject(tagExtractor) && Marshal.ReleaseComObject(tagExtractor) > 0)
                    {
                    }
                    tagExtractor = null;
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotUpdateHotspots, ex);

                throw;
            }
        }

        /// <summary>
        /// Maps an extractor result code to localized text; any code without a case gets the
        /// unknown-error text.
        /// </summary>
        private static string ICTagExractorResultCodeToMessage(ICTags.ictResultCode code)
        {
            switch (code)
            {
                case ICTags.ictResultCode.ictResult_GenericError:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_GenericError;
                case ICTags.ictResultCode.ictResult_Ok:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_Ok;
                case ICTags.ictResultCode.ictResult_NoAccessLibrary:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_NoAccessLibrary;
                case ICTags.ictResultCode.ictResult_FileNotOpened:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_FileNotOpened;
                case ICTags.ictResultCode.ictResult_CannotOpenFile:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_CannotOpenFile;
                case ICTags.ictResultCode.ictResult_DocVerNotSupported:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_DocVerNotSupported;
                case ICTags.ictResultCode.ictResult_NotAMdocument:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_NotAmDocument;
                case ICTags.ictResultCode.ictResult_ObjNotFound:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_ObjNotFound;
                case ICTags.ictResultCode.ictResult_SaveLogError:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_SaveLogError;
                case ICTags.ictResultCode.ictResult_EmptyLog:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_EmptyLog;
                case ICTags.ictResultCode.ictResult_NoAssetSet:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_NoAssetSet;
                case ICTags.ictResultCode.ictResult_CheckLicenseError:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_CheckLicenseError;
                case ICTags.ictResultCode.ictResult_InvalidLicense:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_InvalidLicense;
                case ICTags.ictResultCode.ictResult_InvalidPatchArea:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_InvalidPatchArea;
                case ICTags.ictResultCode.ictResult_PatchAreaIsExpired:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_PatchAreaIsExpired;
                default:
                    return AssetManagement_Models.IcTagExtractor_ResultMsg_UnknownError;
            }
        }

        /// <summary>
        /// Changing this affects only the next refresh, which is when the extraction path is
        /// chosen.
        /// </summary>
        bool IAutoCadTagSynchronizerPresenter.TextTags
        {
            get
            {
                return _fromText;
            }
            set
            {
                _fromText = value;
            }
        }
        /// <summary>
        /// Changing this affects grouping on the next refresh; the rows already grouped keep their
        /// places until then.
        /// </summary>
        bool IAutoCadTagSynchronizerPresenter.IncludeTagTypeInComparison
        {
            get
            {
                return _IncludeTagTypeInComparison;
            }
            set
            {
                _IncludeTagTypeInComparison = value;
            }
        }

        /// <summary>
        /// Builds a search for objects of the tag document type, including those outside the
        /// current scope, whose tag id property equals any of tagIds, and returns the rows with the
        /// columns of propertyDefinitions.
        /// </summary>
        private MeridianAdServer.BCReadOnlyCollection<MeridianAdServer.BCDocument> GetObjectsByTagIds(IEnumerable<string> tagIds, MeridianAdServer.BCCollectionBase<MeridianAdServer.BCPropertyDef> propertyDefinitions)
        {
            if (tagIds == null)
            {
                throw new ArgumentNullException("tagIds");
            }

            using (var searchQueryDefinition = repository.NewSearchQuery())
            {
                searchQueryDefinition.ShowOutOfScopeDocs = true;

                // Both settings checks run before the search is executed, so a missing setting
                // throws AssetManagementException with its own message.
                if (settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(settings.tagSet.documentType))
                {
                    throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_ObjectDocumentTypeIsNotSelected);
                }
                // Filter by document type
                searchQueryDefinition.DocumentTypeFilters.Add(tagDocumentType);

                // Property "tag id" must be filled
                if (settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(settings.tagSet.idProperty))
                {
                    throw new AssetManagementException(AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_TagIdPropertyIsNotSelected);
                }
                var tagIdProperty = Utilities.GetPropertyDefByName(
                    (settings.tagSet.idProperty), repository.Environment);
                if (tagIdProperty == null)
                {
                    throw new AssetManagementException(
                                            String.Format(
                                                AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_CannotGetTagIdPropertyDefinition,
                                                (string)settings.tagSet.idProperty
                                                )
                                            );
                }
                // The property definition is disposed when the block ends, after ExecuteQuery has
                // run.
                using (tagIdProperty)
                {
                    // Property "tag id" value should be in the list
                    foreach (var tagId in tagIds)
                    {
                        // One equality filter per tag id.
                        var tagIdFilter = searchQueryDefinition.NewPropertyFilter();
                        tagIdFilter.Property = tagIdProperty;
                        tagIdFilter.Operator = MeridianAdServer.OperatorKind.OperatorEquals;
                        tagIdFilter.Value = tagId;
                    }
                    // With one equality filter per id, LogicalOR lets an object match any single
                    // id; with AND no object could equal two different ids at once.
                    searchQueryDefinition.LogicalOR = true;

                    return repository.ExecuteQuery(searchQueryDefinition, propertyDefinitions);
                }
            }
        }

        /// <summary>
        /// The four fixed leading columns of the query results; the tag id and type columns follow
        /// at index 4 and 5.
        /// </summary>
        private enum AutoProperties
        {
            ObjectId = 0,
            ClassId,
            InternalName,
            DisplayName,
        }

        /// <summary>
        /// Backed by byte so a value fits TagRow.StatusNumber; the numbers follow declaration order
        /// from NotDefined = 0, so reordering members changes the stored numbers.
        /// </summary>
        private enum TagSyncTagStatus : byte
        {
            NotDefined = 0,
            Ok,
            NotLinked,
            OnlyInDocument,
            MismatchFound,
            MismatchReferenced,
            CoercedReference,
            OnlyInVault,
            Error
        }

        /// <summary>
        /// Entries are lower case because IsDocumentTypeSupported lower-cases the extension before
        /// the lookup.
        /// </summary>
        private static List<string> supportedFileExtensions = new List<string>() { ".dwg", ".dgn" };


        /// <summary>
        /// Declares a COM dual interface here so the document UI's underlying object can be cast to
        /// it for the text search.
        /// </summary>
        [ComImport]
        [GuidAttribute("1CC4F0A6-80F9-4CF6-BDE5-B23D706C8E58")]
        [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
        [TypeLibTypeAttribute(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FOleAutomation)]
        internal interface _IAMDocumentUIText
        {
            /// <summary>
            /// Takes the regular expression as a BSTR and returns a VARIANT; the caller treats it
            /// as an object array of matches.
            /// </summary>
            [return: MarshalAs(UnmanagedType.Struct)]
            object ExtractTags([In, MarshalAs(UnmanagedType.BStr)] string RegExp);
        }

        /// <summary>
        /// Batch size for CreateNewObjects; each batch of up to this many rows is committed before
        /// the next begins.
        /// </summary>
        private const int m_iMaxObjectsInTransaction = 100;
    }

}
