/*
 * Checks whether documents can be linked to or unlinked from a base document, creates references
 * of one reference type between them, and deletes such references, writing an audit record for
 * each link call that raises no error and for each deleted reference. Linking first runs the
 * per-document linkability check, then builds the reference through the vault's object extender
 * when it exposes IAMObjectExtenderEx4, and otherwise through NewDocRef on the source document.
 * Unlinking reads all incoming or outgoing references of the base document in one cached row
 * query, groups reference IDs by the other document's ID, and deletes them through the extender or
 * a fallback call. The repository, base document, reference type, owner window and audit trailer
 * are shared state set by the constructor. Checks report an obstacle as a description string, with
 * null meaning no obstacle, and unlinking returns one exception or null per requested ID, in input
 * order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;


namespace FenveTor.AssetManagement.Models
{
  /// <summary>
  /// Holds one repository, one base document and one reference type; every check, link and unlink
  /// is relative to that base document and limited to that reference type. Dispose it explicitly
  /// through IDisposable so the audit trailer it owns is released.
  /// </summary>
  public class DocumentLinkManager : IDisposable
  {
    /// <summary>
    /// Receives the source and target display names and returns the display name for a new
    /// reference; the result then has its extension stripped in NewReferenceDisplayName.
    /// </summary>
    public delegate string NewReferenceNameSelector(string sourceName, string targetName);

    #region operation blocks

    /// <summary>
    /// Reasons a link can be refused; each value is turned into user text by
    /// GetLinkBlockDescription.
    /// </summary>
    protected enum DocumentLinkBlock
    {
      Clear,
      UserIsNotPrivilegedToManageDocumentLinks,
      DocumentIsNotFoundOrInaccessible,
      VaultIsInHistoryMode,
      TargetIsUnderRevision,
      TargetIsNotReleased,
      SourceIsInDifferentWorkArea,
      ReferenceTypeNotSelected,
      ReferenceTypeNotExists,
      TargetIsRetired,
      Unknown,
    }

    /// <summary>
    /// Reasons an unlink can be refused; it has no released or retired cases, and its shared cases
    /// map to the same resource texts as the link reasons.
    /// </summary>
    protected enum DocumentUnlinkBlock
    {
      Clear,
      UserIsNotPrivilegedToManageDocumentLinks,
      DocumentIsNotFoundOrInaccessible,
      VaultIsInHistoryMode,
      TargetIsUnderRevision,
      SourceIsInDifferentWorkArea,
      ReferenceTypeNotSelected,
      ReferenceTypeNotExists,
      Unknown,
    }

    /// <summary>
    /// Maps a link block to localized text. Clear yields an empty string rather than null, so a
    /// caller testing for null would see Clear as an obstacle; the check methods here return null
    /// directly instead of using Clear. Unknown and any unlisted value fall to the default text.
    /// </summary>
    protected static string GetLinkBlockDescription(DocumentLinkBlock block)
    {
      switch (block)
      {
        case DocumentLinkBlock.Clear:
          return System.String.Empty;
        case DocumentLinkBlock.UserIsNotPrivilegedToManageDocumentLinks:
          return AssetManagement_Models.DocumentLinkBlock_Description_UserHasNotPrivilegeToManageDocumentLinks;
        case DocumentLinkBlock.DocumentIsNotFoundOrInaccessible:
          return AssetManagement_Models.DocumentLinkBlock_Description_DocumentIsNotFondOrInaccessible;
        case DocumentLinkBlock.VaultIsInHistoryMode:
          return AssetManagement_Models.DocumentLinkBlock_Description_VaultIsInHistory;
        case DocumentLinkBlock.TargetIsNotReleased:
          return AssetManagement_Models.DocumentLinkBlock_Description_TargetIsNotReleased;
        case DocumentLinkBlock.TargetIsUnderRevision:
          return AssetManagement_Models.DocumentLinkBlock_Description_TargetIsUnderRevision;
        case DocumentLinkBlock.SourceIsInDifferentWorkArea:
          return AssetManagement_Models.DocumentLinkBlock_Description_SourceIsInDifferentWA;
        case DocumentLinkBlock.ReferenceTypeNotSelected:
          return AssetManagement_Models.DocumentLinkBlock_Description_ReferenceTypeDoesNotSelected;
        case DocumentLinkBlock.ReferenceTypeNotExists:
          return AssetManagement_Models.DocumentLinkBlock_Description_ReferenceTypeDoesNotExist;
        case DocumentLinkBlock.TargetIsRetired:
          return AssetManagement_Models.DocumentLinkBlock_Description_TargetIsRetired;
        default:
          return AssetManagement_Models.DocumentLinkBlock_Description_UnknownDocumentLinkBlock;
      }
    }

    /// <summary>
    /// Same mapping for unlink blocks; the link-only cases are absent because this enum lacks them,
    /// and Unknown shares the default text.
    /// </summary>
    protected static string GetUnlinkBlockDescription(DocumentUnlinkBlock block)
    {
      switch (block)
      {
        case DocumentUnlinkBlock.Clear:
          return System.String.Empty;
        case DocumentUnlinkBlock.UserIsNotPrivilegedToManageDocumentLinks:
          return AssetManagement_Models.DocumentLinkBlock_Description_UserHasNotPrivilegeToManageDocumentLinks;
        case DocumentUnlinkBlock.DocumentIsNotFoundOrInaccessible:
          return AssetManagement_Models.DocumentLinkBlock_Description_DocumentIsNotFondOrInaccessible;
        case DocumentUnlinkBlock.VaultIsInHistoryMode:
          return AssetManagement_Models.DocumentLinkBlock_Description_VaultIsInHistory;
        case DocumentUnlinkBlock.TargetIsUnderRevision:
          return AssetManagement_Models.DocumentLinkBlock_Description_TargetIsUnderRevision;
        case DocumentUnlinkBlock.SourceIsInDifferentWorkArea:
          return AssetManagement_Models.DocumentLinkBlock_Description_SourceIsInDifferentWA;
        case DocumentUnlinkBlock.ReferenceTypeNotSelected:
          return AssetManagement_Models.DocumentLinkBlock_Description_ReferenceTypeDoesNotSelected;
        case DocumentUnlinkBlock.ReferenceTypeNotExists:
          return AssetManagement_Models.DocumentLinkBlock_Description_ReferenceTypeDoesNotExist;
        case DocumentUnlinkBlock.Unknown:
        default:
          return AssetManagement_Models.DocumentLinkBlock_Description_UnknownDocumentLinkBlock;
      }
    }
    #endregion

    #region public routines

    /// <summary>
    /// Only fills the owner window when none is set yet, so a window passed to the constructor or
    /// to an earlier call is never replaced here.
    /// </summary>
    public void SetOwnerWin(IWin32Window ownerWin)
    {
      if (this.m_ownerWin == null)
      {
        this.m_ownerWin = ownerWin;
      }
    }

    /// <summary>
    /// Swaps the base document and reference type used by all later checks, links and unlinks; the
    /// repository, audit trailer and retired-objects setting stay as set by the constructor.
    /// </summary>
    public void ResetVaultObjects(BCDocument baseDoc, BCDocRefType refType)
    {
      baseDocument = baseDoc;
      referenceType = refType;
    }


    /// <summary>
    /// The repository, base document and reference type must be non-null; the name selector and
    /// owner window may be null, in which case the target's display name is used for new references
    /// and no owner window is passed to the extender.
    /// </summary>
    public DocumentLinkManager(BCRepository repository, BCDocument baseDocument, BCDocRefType referenceType, NewReferenceNameSelector customNewReferenceNameSelector, IWin32Window owner)
    {
      if (repository == null)
      {
        throw new System.ArgumentNullException("repository");
      }
      if (baseDocument == null)
      {
        throw new System.ArgumentNullException("baseDocument");
      }
      if (referenceType == null)
      {
        throw new System.ArgumentNullException("referenceType");
      }
      // The owner window is stored first so that SetOwnerWin can later see it as already set.
      m_ownerWin = owner;

      this.repository = repository;
      this.baseDocument = baseDocument;
      this.referenceType = referenceType;
      this.customNewReferenceNameSelector = customNewReferenceNameSelector;
      auditTrailer = new FenveTor.AssetManagement.Common.AuditTrailer(this.repository);
      // The retired-objects setting is read once here; changes made to the settings after
      // construction are not picked up by this instance.
      m_fDisableRetiredObjects = IniSettingsHelper.GetDisableRetiredObjects(repository);
    }

    /// <summary>
    /// The finalizer passes false, so it only marks the instance disposed and leaves the audit
    /// trailer alone.
    /// </summary>
    ~DocumentLinkManager()
    {
      Dispose(false);
    }

    protected bool Disposed { get; private set; }

    /// <summary>
    /// Explicit interface implementation: callers must use a using block or cast to IDisposable.
    /// SuppressFinalize stops the finalizer from running after an explicit dispose.
    /// </summary>
    void IDisposable.Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    /// <summary>
    /// The Disposed flag makes repeated calls no-ops; the audit trailer is disposed only when
    /// called with true.
    /// </summary>
    protected virtual void Dispose(bool disposing)
    {
      if (!this.Disposed)
      {
        if (disposing)
        {
          ((IDisposable)auditTrailer).Dispose();
        }
        this.Disposed = true;
      }
    }

    /// <summary>
    /// Re-evaluated on every read against the current base document, so it follows any change made
    /// through ResetVaultObjects.
    /// </summary>
    public bool UserHasPrivilegeForCurrentDocumentLinkManagement
    {
      get { return Utilities.IsUserPrivilegedToManageDocumentLinks(baseDocument); }
    }

    /// <summary>
    /// Returns one entry per input document, in the same order, with null meaning linkable. When
    /// the repository is viewing a past moment (history mode), no document is inspected and every
    /// entry gets the history-mode text; for three documents that is three identical strings.
    /// </summary>
    public IList<string> LinkabilityCheck(IList<BCDocument> documents, bool asIncoming)
    {
      List<string> results = new List<string>(documents.Count);
      if (repository.Moment.HasValue)
      {
        string description = GetUnlinkBlockDescription(DocumentUnlinkBlock.VaultIsInHistoryMode);
        for (int i = 0; i < documents.Count; i++)
        {
          results.Add(description);
        }
        return results;
      }

      foreach (BCDocument document in documents)
      {
        results.Add(LinkabilityCheck(document, asIncoming));
      }
      return results;
    }

    /// <summary>
    /// Wraps one document in a list to reuse the batch check, so history mode is honoured here too;
    /// returns true only when no obstacle text came back.
    /// </summary>
    public bool IsLinkable(BCDocument document, bool asIncoming, out string obstacleDescription)
    {
      IList<BCDocument> documents = new List<BCDocument> { document };
      IList<string> results = LinkabilityCheck(documents, asIncoming);
      obstacleDescription = results[0];
      return obstacleDescription == null;
    }

    /// <summary>
    /// A failed lookup is swallowed and leaves fso null, and an object that is not a document
    /// becomes null through the as cast; both reach the per-document check as null and yield the
    /// not-found text. The fetched object is disposed only after the check has returned.
    /// </summary>
    public bool IsLinkable(string documentId, bool asIncoming, out string obstacleDescription)
    {
      BCFSObject fso = null;
      try
      {
        try
        {
          fso = repository.GetFSObject(documentId);
        }
        catch
        {
          /* Do nothing. */
        }
        return IsLinkable(fso as BCDocument, asIncoming, out obstacleDescription);
      }
      finally
      {
        if (fso != null)
        {
          fso.Dispose();
          fso = null;
        }
      }
    }

    /// <summary>
    /// Only checks the user's link-management privilege per document ID; null means unlinkable,
    /// otherwise the privilege text. Output order matches input order, duplicates included.
    /// </summary>
    public IList<string> UnlinkabilityCheck(IList<string> documentIds)
    {
      List<string> results = new List<string>(documentIds.Count);
      string description = GetUnlinkBlockDescription(DocumentUnlinkBlock.UserIsNotPrivilegedToManageDocumentLinks);
      foreach (string documentId in documentIds)
      {
        results.Add(Utilities.IsUserPrivilegedToManageDocumentLinks(documentId, repository) ? null : description);
      }
      return results;
    }

    /// <summary>
    /// Single-ID form of UnlinkabilityCheck; true when no obstacle text was returned.
    /// </summary>
    public bool IsUnlinkable(string documentId, out string obstacleDescription)
    {
      IList<string> documentIds = new List<string> { documentId };
      IList<string> results = UnlinkabilityCheck(documentIds);
      obstacleDescription = results[0];
      return obstacleDescription == null;
    }

    /// <summary>
    /// Uses the custom selector when one was given, then strips the extension; for a target named
    /// "Pump.dwg" without a selector the reference is named "Pump".
    /// </summary>
    private string NewReferenceDisplayName(string sourceDisplayName, string targetDisplayName)
    {
      return Path.GetFileNameWithoutExtension((customNewReferenceNameSelector != null) ? customNewReferenceNameSelector(sourceDisplayName, targetDisplayName) : targetDisplayName);
    }

    /// <summary>
    /// Resolves the ID and delegates to the document overload. A failed lookup or an object that is
    /// not a document is turned into the not-found text; every exception ends up as the obstacle
    /// text and the method returns false.
    /// </summary>
    public bool Link(string documentId, bool incoming, out string obstacleDescription)
    {
      bool result = false;
      BCFSObject fsObject = null;
      try
      {
        try
        {
          fsObject = repository.GetFSObject(documentId);
        }
        catch
        {
          throw new AssetManagementException(GetLinkBlockDescription(DocumentLinkBlock.DocumentIsNotFoundOrInaccessible));
        }
        try
        {
          BCDocument targetDocument = (BCDocument)fsObject;
          result = Link(targetDocument, incoming, out obstacleDescription);
        }
        catch (InvalidCastException ex)
        {
          // not document
          throw new AssetManagementException(GetLinkBlockDescription(DocumentLinkBlock.DocumentIsNotFoundOrInaccessible), ex);
        }
      }
      catch (Exception e)
      {
        // Catches both the wrapped lookup errors thrown above and anything else, so this overload
        // never throws to the caller.
        obstacleDescription = e.Message;
      }
      finally
      {
        if (fsObject != null)
        {
          fsObject.Dispose();
          fsObject = null;
        }
      }
      return result;
    }

    /// <summary>
    /// When incoming is true the given document is the source and the base document the
    /// destination; otherwise the reverse. Returns false with the obstacle text when the check
    /// fails, and false with the exception message when creation throws.
    /// </summary>
    public bool Link(BCDocument document, bool incoming, out string obstacleDescription)
    {
      bool result = false, customLinked = false;
      BCObjectExtender gsExt = null;
      BCServiceProvider spcl = null;

      if (IsLinkable(document, incoming, out obstacleDescription))
      {
        try
        {
          // References are always created as outgoing from the source, so an incoming link is
          // built on the other document pointing at the base document.
          BCDocument sourceDocument = incoming ? document : baseDocument, destinationDocument = incoming ? baseDocument : document;
          string newReferenceId = "";
          string newReferenceDisplayName = NewReferenceDisplayName(sourceDocument.DisplayName, destinationDocument.DisplayName);

          spcl = new BCServiceProvider(sourceDocument.Repository);
          gsExt = new BCObjectExtender(sourceDocument, spcl, m_ownerWin);
          if (gsExt != null)
          {
            // The extender path is used only when the underlying object implements
            // IAMObjectExtenderEx4; otherwise customLinked stays false and the plain NewDocRef
            // route runs.
            IAMObjectExtenderEx4 objExt = gsExt.UnderlyingObject as IAMObjectExtenderEx4;
            if (objExt != null)
            {
              AMDocRef createdRef = objExt.CreateOutgoingReference(referenceType.UnderlyingObject as AMDocRefType,
                destinationDocument.UnderlyingObject as AMDocument, newReferenceDisplayName);
              if (createdRef != null)
              {
                newReferenceId = createdRef.ID;
                result = true;
              }
              // Set even when CreateOutgoingReference returns null, so the NewDocRef fallback is
              // not tried after the extender has been asked; result stays false in that case.
              customLinked = true;
            }
          }
          if (!customLinked)
          {
            BCDocRef createdRef = sourceDocument.NewDocRef(destinationDocument.ID, referenceType);
            if (createdRef != null)
            {
              createdRef.DisplayName = newReferenceDisplayName;
              newReferenceId = createdRef.ID;
              createdRef.Dispose();
              result = true;
            }
          }
          // Reached whenever creation raised no exception, so the audit record is written even if
          // no reference came back; newReferenceId then stays an empty string.
          obstacleDescription = null;
          auditTrailer.AddLinkAuditRecord(sourceDocument, referenceType.Name, destinationDocument.ID, newReferenceId);
        }
        catch (Exception e)
        {
          obstacleDescription = e.Message;
        }
        // Disposal happens after the catch, which handles every exception, so both helpers are
        // released on success and on failure alike.
        if (gsExt != null)
        {
          gsExt.Dispose();
        }

        if (spcl != null)
        {
          spcl.Dispose();
        }
      }
      return result;
    }

    /// <summary>
    /// Returns one entry per ID in objectIds, null for success. When objectCanBeUnlinked is true,
    /// an ID with no matching reference counts as success instead of a ReferenceIsNotFound error.
    /// </summary>
    public IList<Exception> Unlink(IList<string> objectIds, bool incoming, bool objectCanBeUnlinked)
    {
      return (incoming ? DeleteIncomingReferences(objectIds, objectCanBeUnlinked) : DeleteOutgoingReferences(objectIds, objectCanBeUnlinked));
    }

    #endregion

    #region private part

    /// <summary>
    /// Collects, for one source document, the IDs of all its references pointing at the base
    /// document.
    /// </summary>
    private class ObjectReferenceIdsHolder
    {
      public string sourceId;
      public List<string> referenceIds = new List<string>();
    }

    /// <summary>
    /// Column positions within each row returned by GetMultipleRowColumns for a reference
    /// collection.
    /// </summary>
    private static class RefrenceCollectionIndexes
    {
      public const int ReferenceId = 0;
      public const int DocumentReferenceTypeId = 1;
      public const int SourceId = 5;
      public const int DestinationId = 8;
    }

    /// <summary>
    /// Incoming references live on the other documents, so rows are grouped by their source ID and
    /// deletion happens per source document.
    /// </summary>
    private IList<Exception> DeleteIncomingReferences(IList<string> objectIds, bool objectCanBeUnlinked)
    {
      if (objectIds == null)
      {
        throw new System.ArgumentNullException("objectIds");
      }
      // The hash removes duplicate IDs, so each document is processed once; duplicates in the
      // input still each get an entry in the result.
      HashSet<string> objectIdHash = new HashSet<string>(objectIds);
      Dictionary<string, ObjectReferenceIdsHolder> holdersByObjectId = new Dictionary<string, ObjectReferenceIdsHolder>(objectIdHash.Count);

      using (BCReadOnlyCollection<BCDocRef> references = baseDocument.IncomingDocRefs(referenceType, false))
      {
        references.CacheResults = true;
        // Reads all rows in one call, with results cached, rather than opening each reference
        // object.
        object[] refValues = (object[])references.GetMultipleRowColumns(0, -1);

        foreach (object[] refValue in refValues)
        {
          string objectId = (string)refValue[RefrenceCollectionIndexes.SourceId];
          if (objectIdHash.Contains(objectId))
          {
            ObjectReferenceIdsHolder holder;
            if (!holdersByObjectId.TryGetValue(objectId, out holder))
            {
              holder = new ObjectReferenceIdsHolder {sourceId=objectId};
              holdersByObjectId.Add(objectId, holder);
            }
            string refId = (string)refValue[RefrenceCollectionIndexes.ReferenceId];
            holder.referenceIds.Add(refId);
          }
        }
      }

      Dictionary<string, Exception> deleteExceptionsByObjectId = new Dictionary<string, Exception>(objectIdHash.Count);
      // Runs against this manager's repository without committing between documents.
      DeleteIncomingReferences(objectIdHash, holdersByObjectId, objectCanBeUnlinked, deleteExceptionsByObjectId, repository, false);

      // Re-expands the per-ID outcomes in input order; for inputs A, B, A with no reference to A
      // and objectCanBeUnlinked false, the result is the same A exception, null, and that
      // exception again.
      List<Exception> resultExceptions = new List<Exception>(objectIds.Count());
      foreach (string objectId in objectIds)
      {
        resultExceptions.Add(deleteExceptionsByObjectId.ContainsKey(objectId) ? deleteExceptionsByObjectId[objectId] : null);
      }

      return resultExceptions;
    }

    /// <summary>
    /// Deletes the grouped references document by document and records each failure under its
    /// object ID. With interimCommit true the repository is committed after each source document,
    /// so completed documents persist even if a later one fails.
    /// </summary>
    private void DeleteIncomingReferences(HashSet<string> objectIdHash, Dictionary<string, ObjectReferenceIdsHolder> holdersByObjectId, bool objectCanBeUnlinked, Dictionary<string, Exception> deleteExceptionsByObjectId, BCRepository workRepository, bool interimCommit)
    {
      if (objectIdHash == null)
      {
        throw new System.ArgumentException("objectIdHash");
      }
      if (holdersByObjectId == null)
      {
        throw new System.ArgumentException("holdersByObjectId");
      }
      if (deleteExceptionsByObjectId == null)
      {
        throw new System.ArgumentException("deleteExceptionsByObjectId");
      }
      BCObjectExtender gsExt = null;
      string cachedSourceId = "";
      BCServiceProvider spcl = null;
      IAMObjectExtenderEx4 objExt = null;
      try
      {
        // If the service provider cannot be created it stays null and every deletion below takes
        // the fallback DeleteOutGoingDocRefWithID route.
        spcl = new BCServiceProvider(workRepository);
      }
      catch
      {
        // If spcl isn't available, use default routines.
      }
      foreach (string objectId in objectIdHash)
      {
        Exception exception;
        if (holdersByObjectId.ContainsKey(objectId))
        {
          ObjectReferenceIdsHolder holder = holdersByObjectId[objectId];
          try
          {
            string sourceId = holder.sourceId;
            // The cast throws when the ID is not a document; that exception is stored for this
            // object ID and processing continues with the next one.
            using (BCDocument sourceDocument = (BCDocument)workRepository.GetFSObject(sourceId))
            {
              foreach (string referenceId in holder.referenceIds)
              {
                // The extender is rebuilt only when the source ID changes, compared
                // case-insensitively; the previous one is disposed first so only one extender is
                // open at a time.
                if (String.Compare(cachedSourceId, sourceId, StringComparison.OrdinalIgnoreCase) != 0)
                {
                  if (gsExt != null)
                  {
                    gsExt.Dispose();
                  }
                  objExt = null;
                  cachedSourceId = sourceId;

                  gsExt = new BCObjectExtender(sourceDocument, spcl, m_ownerWin);
                  if (gsExt != null)
                  {
                    objExt = gsExt.UnderlyingObject as IAMObjectExtenderEx4;
                  }
                }
                // The extender route needs the service provider, the extender and its
                // IAMObjectExtenderEx4 interface; if any is missing the document's own delete call
                // is used.
                if ((spcl != null) && (gsExt != null) && (objExt != null))
                {
                  objExt.DeleteOutgoingReference(referenceId);
                }
                else
                {
                  sourceDocument.DeleteOutGoingDocRefWithID(referenceId);
                }
                // One audit record per deleted reference, with the base document as the link
                // target.
                auditTrailer.AddUnlinkAuditRecord(sourceDocument, this.baseDocument.ID, referenceId);
              }
            }
            if (interimCommit)
            {
              workRepository.Commit();
            }
            exception = null;
          }
          catch (Exception e)
          {
            // A failure partway through a document's reference list leaves the earlier references
            // of that document already deleted; the whole document is reported with this one
            // exception.
            exception = e;
          }

        }
        else
        {
          // No reference from this object to the base document was found: either success or a
          // ReferenceIsNotFound error, depending on objectCanBeUnlinked.
          exception = (objectCanBeUnlinked ? null : new AssetManagementException(AssetManagement_Models.ReferenceIsNotFound));
        }

        if (exception != null)
        {
          deleteExceptionsByObjectId.Add(objectId, exception);
        }
      }

      if (gsExt != null)
      {
        gsExt.Dispose();
      }
      if (spcl != null)
      {
        spcl.Dispose();
      }
    }

    /// <summary>
    /// Outgoing references belong to the base document, so rows are grouped by destination ID and
    /// all deletions act on the base document's collection; no interim commit is done here.
    /// </summary>
    private IList<Exception> DeleteOutgoingReferences(IList<string> objectIds, bool objectCanBeUnlinked)
    {
      if (objectIds == null)
      {
        throw new System.ArgumentNullException("objectIds");
      }

      using (BCCollection<BCDocRef> references = baseDocument.OutgoingDocRefs(referenceType, false))
      {
        BCObjectExtender gsExt = null;
        BCServiceProvider spcl = null;
        IAMObjectExtenderEx4 objExt = null;

        references.CacheResults = true;

        HashSet<string> objectIdHash = new HashSet<string>(objectIds);
        Dictionary<string, List<string>> refIdsByObjId = new Dictionary<string, List<string>>(objectIdHash.Count);
        // Single cached row query over all outgoing references of the selected type.
        object[] refValues = (object[])references.GetMultipleRowColumns(0, -1);
        foreach (object[] refValue in refValues)
        {
          string objectId = (string)refValue[RefrenceCollectionIndexes.DestinationId];
          if (objectIdHash.Contains(objectId))
          {
            List<string> refIds;
            if (!refIdsByObjId.TryGetValue(objectId, out refIds))
            {
              refIds = new List<string>();
              refIdsByObjId.Add(objectId, refIds);
            }
            string refId = (string)refValue[RefrenceCollectionIndexes.ReferenceId];
            refIds.Add(refId);
          }
        }

        // Failure anywhere while creating the service provider, extender or interface leaves the
        // rest null, which selects the collection's Remove call below.
        try
        {
          spcl = new BCServiceProvider(baseDocument.Repository);
          gsExt = new BCObjectExtender(baseDocument, spcl, m_ownerWin);
          objExt = gsExt.UnderlyingObject as IAMObjectExtenderEx4;
        }
        catch
        {
          /* If spcl isn't available, use default routines. */
        }

        Dictionary<string, Exception> failures = new Dictionary<string, Exception>(objectIdHash.Count);
        foreach (string objectId in objectIdHash)
        {
          Exception curFailure;
          if (refIdsByObjId.ContainsKey(objectId))
          {
            try
            {
              foreach (string referenceId in refIdsByObjId[objectId])
              {
                if ((spcl != null) && (gsExt != null) && (objExt != null))
                {
                  objExt.DeleteOutgoingReference(referenceId);
                }
                else
                {
                  // Removes by reference ID through the same collection that was read above, which
                  // stays open until the using block ends.
                  references.Remove(referenceId);
                }
                // Audit record with the base document as source and the unlinked object as target.
                auditTrailer.AddUnlinkAuditRecord(this.baseDocument, objectId, referenceId);
              }
              curFailure = null;
            }
            catch (Exception e)
            {
              curFailure = e;
            }

          }
          else
          {
            curFailure = (objectCanBeUnlinked ? null : new AssetManagementException(AssetManagement_Models.ReferenceIsNotFound));
          }

          if (curFailure != null)
          {
            failures.Add(objectId, curFailure);
          }
        }

        // Same input-order expansion as for incoming references, duplicate IDs included.
        List<Exception> resultExceptions = new List<Exception>(objectIds.Count());
        foreach (string objectId in objectIds)
        {
          resultExceptions.Add(failures.ContainsKey(objectId) ? failures[objectId] : null);
        }
        // The extender and service provider are released before the collection, which is disposed
        // when the using block ends.
        if (gsExt != null)
        {
          gsExt.Dispose();
        }
        if (spcl != null)
        {
          spcl.Dispose();
        }
        return resultExceptions;

      }
    }

    /// <summary>
    /// Returns null when linkable, otherwise the first obstacle found: missing document, missing
    /// privilege on that document, retired target, or a source outside the current work package,
    /// checked in that order.
    /// </summary>
    protected string LinkabilityCheck(BCDocument document, bool asIncoming)
    {
      if (document == null)
      {
        return GetLinkBlockDescription(DocumentLinkBlock.DocumentIsNotFoundOrInaccessible);
      }
      if (!Utilities.IsUserPrivilegedToManageDocumentLinks(document))
      {
        return GetLinkBlockDescription(DocumentLinkBlock.UserIsNotPrivilegedToManageDocumentLinks);
      }
      // Direction decides roles: for incoming links the base document is the target, for outgoing
      // links it is the source.
      BCDocument targetDocument = asIncoming ? this.baseDocument : document;
      BCDocument sourceDocument = asIncoming ? document : this.baseDocument;
      
      // The retired check applies only when the setting read at construction is on; an Obsolete
      // workflow status then blocks linking to that target.
      if (m_fDisableRetiredObjects && targetDocument.Workflow.Status == Status.Obsolete)
      {
        return GetLinkBlockDescription(DocumentLinkBlock.TargetIsRetired);
      }

      // The source must be in the current work package, since the new reference is created on the
      // source document.
      if (!sourceDocument.Versionable.InCurrentWorkPackage)
      {
        return GetLinkBlockDescription(DocumentLinkBlock.SourceIsInDifferentWorkArea);
      }
      return null;
    }

    /// <summary>
    /// Repository used for lookups, the history-mode test and incoming deletions; fixed for the
    /// instance's lifetime.
    /// </summary>
    private BCRepository repository;
    /// <summary>
    /// Base document and reference type can be replaced through ResetVaultObjects.
    /// </summary>
    private BCDocument baseDocument;
    private BCDocRefType referenceType;
    private readonly NewReferenceNameSelector customNewReferenceNameSelector;
    private readonly AuditTrailer auditTrailer;

    /// <summary>
    /// Owner window passed to each object extender; it can be set only while still null.
    /// </summary>
    private System.Windows.Forms.IWin32Window m_ownerWin;
    /// <summary>
    /// Whether retired (Obsolete) targets are refused, read from the ini settings at construction.
    /// </summary>
    private bool m_fDisableRetiredObjects;
    #endregion
  }
}
