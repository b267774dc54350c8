using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Remoting;
using System.Threading;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;
using Excel = Microsoft.Office.Interop.Excel;
using GridDataSet = FenveTor.AssetManagement.UI.ModelsGridDataSet;
using Names = FenveTor.AssetManagement.Common.Names;
using Resources = FenveTor.AssetManagement.UI.AutoCadTagSync;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  /// <summary>
  /// This class represents the presentation logic for AutoCADTagSync UI.
  /// </summary>
  /// <remarks>
  /// <para>This class doesn't represent any UI elements; it only represents presentation logic.</para>
  /// <para>This class (or other Presenter classes) neither depend on concrete UI implementation nor 
  /// reference particular UI. 
  /// Presenter interface and view implementation depend on each other via abstractions, that allows 
  /// multiple UI completely implemented without the Presenter component.</para>
  /// </remarks>
  public partial class AutoCadTagSyncPresenter : IAutoCadTagSyncPresenter, IDisposable
  {
    #region Fields

    private readonly Core core;
    private readonly IDocumentExplorer documentExplorer;
    private readonly EnvironmentSet settings;
    private readonly bool referencesIsIncoming;
    private readonly bool userHasPrivilegeForCurrentDocument;

    private IAutoCadAssetCollection drawingObjectCollection;
    private IWin32Window m_ownerWin;

    /// <summary>
    /// Equals the number of AutoProperties members (4), which is the column index of the tag id in
    /// every vault query row. Reordering or extending AutoProperties changes every index derived
    /// from it.
    /// </summary>
    private int AutoPropertiesCount = Enum.GetValues(typeof(AutoProperties)).Length;
    private readonly GridDataSet.TagDataTable table = new GridDataSet.TagDataTable();

    private readonly List<string> customColumnHeaders = new List<string>();
    private readonly List<DataColumn> customDataColumns = new List<DataColumn>();
    private readonly List<string> propertiesToBeRequested = new List<string>();

    /// <summary>
    /// The two maps are kept in step by PopulateDrawingObjectData. After an Assign,
    /// tableRowsByDrawingObject may hold null for a drawing object.
    /// </summary>
    private readonly Dictionary<GridDataSet.TagRow, IAutoCadAsset> drawingObjectsByTableRow = new Dictionary<GridDataSet.TagRow, IAutoCadAsset>();
    private readonly Dictionary<IAutoCadAsset, GridDataSet.TagRow> tableRowsByDrawingObject = new Dictionary<IAutoCadAsset, GridDataSet.TagRow>();

    #endregion

    #region Construction/Disposal

    /// <summary>
    /// Initializes a new instance of the <see cref="AutoCadTagSyncPresenter"/> class.
    /// </summary>
    /// <param name="document">The document.</param>
    /// <param name="settings">The settings.</param>
    /// <param name="documentExplorer">The document explorer.</param>
    /// <exception cref="AssetManagementException">
    /// Instance cannot be created.
    /// </exception>
    public AutoCadTagSyncPresenter(BCDocument document, EnvironmentSet settings, IDocumentExplorer documentExplorer)
    {
      try
      {
        if (document == null) throw new ArgumentNullException("document");
        if (settings == null) throw new ArgumentNullException("settings");
        if (documentExplorer == null) throw new ArgumentNullException("documentExplorer");

        this.settings = settings;
        this.documentExplorer = documentExplorer;
        this.core = new Core(document, settings);

        if (m_ownerWin != null)
        {
          this.core.SetOwnerWindow(m_ownerWin);
        }

        // Read once, so privilege changes made while the presenter is open are not picked up.
        this.userHasPrivilegeForCurrentDocument = this.core.DocumentLinkManager.UserHasPrivilegeForCurrentDocumentLinkManagement;
        // Missing reference settings mean the outgoing direction.
        this.referencesIsIncoming = (settings.referenceSet != null) ? settings.referenceSet.refenceIsIncomingForDocument.GetValueOrDefault() : false;

        this.LoadCustomizationSettings();
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotCreateObject, e);
      }
    }

    /// <summary>
    /// Creates the stand alone instance of the <see cref="AutoCadTagSyncPresenter"/> class.
    /// </summary>
    /// <param name="documentPath">The document path.</param>
    /// <param name="documentExplorer">The document explorer.</param>
    /// <returns>
    /// The stand alone instance of the <see cref="AutoCadTagSyncPresenter"/> class.
    /// </returns>
    /// <exception>
    /// Stand alone instance of AutoCadTagSyncPresenter cannot be created.
    /// </exception>
    public static AutoCadTagSyncPresenter CreateStandaloneInstance(string documentPath, IDocumentExplorer documentExplorer)
    {
      if (String.IsNullOrEmpty(documentPath))
        throw new ArgumentException("documentPath");

      try
      {
        using (var nameSpace = new BCNameSpace())
        {
          BCRepository repository = null;
          try
          {
            nameSpace.DocumentFromPath(documentPath, ref repository);
          }
          catch (Exception e)
          {
            throw new AssetManagementException(String.Format(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotAccessVaultDocument, documentPath, (repository != null) ? repository.Name : null), e);
          }

          // Core keeps only document IDs and a repository clone, and reloads its own objects, so
          // this document can be disposed once the constructor returns.
          using (var document = nameSpace.DocumentFromPath(documentPath, ref repository))
          {
            var environmentSettings = FenveTor.AssetManagement.Models.Utilities.GetEnvironmentSettings(repository.Environment);
            // Without an explorer, one is built for the file at documentPath.
            var actualDocumentExplorer = (documentExplorer != null) ? documentExplorer : (IDocumentExplorer)new DocumentExplorerWithIcTagExtractor(documentPath);
            
            return new AutoCadTagSyncPresenter(document, environmentSettings, actualDocumentExplorer);
          }
        }
      }
      catch (Exception e)
      {
        // An AssetManagementException is passed on as is rather than being wrapped a second time.
        throw (e as AssetManagementException) ?? new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotCreateStandalonePresenter, e);
      }
    }

    /// <summary>
    /// Initializes a finalizer of an instance of the <see cref="AutoCadTagSyncPresenter "/> class.
    /// </summary>
    ~AutoCadTagSyncPresenter()
    {
      this.Dispose(false);
    }

    /// <summary>
    /// Determines whether the specified document type is supported.
    /// </summary>
    /// <param name="document">The document.</param>
    /// <returns>
    /// Value indicating weather or not the specified document type is supported.
    /// </returns>
    public static bool IsDocumentTypeSupported(BCDocument document)
    {
      return Core.IsDocumentTypeSupported(document);
    }

    /// <summary>
    /// Explicit implementation, so callers must cast to IDisposable to release the core and the
    /// drawing object collection.
    /// </summary>
    void IDisposable.Dispose()
    {
      this.Dispose(true);
      GC.SuppressFinalize(this);
    }

    #endregion

    #region Properties

    /// <summary>
    /// Gets or sets a value indicating whether this instance is disposed.
    /// </summary>
    private bool Disposed { get; set; }

    #endregion
    
    #region Methods

    /// <summary>
    /// Releases unmanaged and - optionally - managed resources.
    /// </summary>
    /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    private void Dispose(bool disposing)
    {
      // On the finalizer path nothing is released, and the instance is only marked as disposed.
      if (!this.Disposed)
      {
        if (disposing)
        {
          if (this.drawingObjectCollection != null)
          {
            this.drawingObjectCollection.Dispose();
          }

          ((IDisposable)this.core).Dispose();
        }

        this.Disposed = true;
      }
    }

    #region 

    GridDataSet.TagDataTable IAutoCadTagSyncPresenter.Data
    {
      get { return this.table; }
    }

    string IAutoCadTagSyncPresenter.CustomColumnAttributeName
    {
      get { return "Custom"; }
    }

    bool IAutoCadTagSyncPresenter.UserHasEditPrivilege
    {
      get { return this.userHasPrivilegeForCurrentDocument; }
    }

    /// <summary>
    /// Refreshes the data.
    /// </summary>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="hostWindow"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">Data refresh failed.</exception>
    void IAutoCadTagSyncPresenter.RefreshData(IWin32Window hostWindow)
    {
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        this.RefreshTable();
      }
      catch (AssetManagementException e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_DataRefreshFailed, e);
      }
    }

    /// <summary>
    /// Determines whether the specified rows is applicable for assign.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <returns>
    /// Value indicating weather or not the specified rows is applicable for assign.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="rows"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    bool IAutoCadTagSyncPresenter.IsRowsApplicableForAssign(IList<GridDataSet.TagRow> rows)
    {
      if (rows == null) throw new ArgumentNullException("rows");

      // Exactly two rows are needed, one valid source and one valid destination, in either order.
      // Any other count returns false.
      return rows.Count == 2 
        && (this.IsRowApplicableToBeAssignableTagSource(rows[0]) && this.IsRowApplicableToBeAssignableTagDestination(rows[1]) 
        || this.IsRowApplicableToBeAssignableTagSource(rows[1]) && this.IsRowApplicableToBeAssignableTagDestination(rows[0]));
    }

    /// <summary>
    /// Determines whether the specified row is applicable for link.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the specified row is applicable for link.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    bool IAutoCadTagSyncPresenter.IsRowApplicableForLink(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      string _;

      // The row must not be linked yet and must hold a vault object, and the link manager must
      // accept it. The manager's reason is discarded here.
      return !row.Referenced && !row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId) && this.core.DocumentLinkManager.IsLinkable(row.ObjectId, this.referencesIsIncoming, out _);
    }

    /// <summary>
    /// Determines whether the specified row is applicable for unlink.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the specified row is applicable for unlink.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    bool IAutoCadTagSyncPresenter.IsRowApplicableForUnlink(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      string _;

      return row.Referenced && !row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId) && this.core.DocumentLinkManager.IsUnlinkable(row.ObjectId, out _);
    }

    /// <summary>
    /// Determines whether the specified row is applicable for zoom to drawing object.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the specified row is applicable for zoom to drawing object.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    bool IAutoCadTagSyncPresenter.IsRowApplicableForZoomToDrawingObject(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      // A row loses its drawing object after it has been the destination of an Assign.
      return this.drawingObjectsByTableRow.ContainsKey(row) && this.drawingObjectsByTableRow[row] != null;
    }

    /// <summary>
    /// Determines whether the specified row is applicable for create new objects.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the specified row is applicable for create new objects.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    bool IAutoCadTagSyncPresenter.IsRowApplicableForCreateNewObjects(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      // Only drawing-only rows with a tag id that is usable for a new record, meaning non-empty
      // and without '?'.
      return row.StatusNumber == (byte)TagSyncTagStatus.OnlyInDocument && !row.IsIdNull() && !row.Id.Contains('?');
    }

    /// <summary>
    /// Determines whether the specified row is applicable for edit object.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the object related to the specified row can be edited.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    bool IAutoCadTagSyncPresenter.IsRowApplicableForEditObject(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      return !row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId);
    }

    /// <summary>
    /// Assigns the tag ids.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Tag Ids assign failed.
    /// </exception>
    IEnumerable<AssetManagementException> IAutoCadTagSyncPresenter.Assign(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow)
    {
      if (rows == null) throw new ArgumentNullException("rows");
      if (rows == hostWindow) throw new ArgumentNullException("hostWindow");

      if (!((IAutoCadTagSyncPresenter)this).IsRowsApplicableForAssign(rows))
        throw new AssetManagementException();

      try
      {
        this.ClearRowErrors();

        try
        {
          GridDataSet.TagRow sourceRow;
          GridDataSet.TagRow destinationRow;

          if (this.IsRowApplicableToBeAssignableTagSource(rows[0]) && this.IsRowApplicableToBeAssignableTagDestination(rows[1]))
          {
            sourceRow = rows[0];
            destinationRow = rows[1];
          }
          else if (this.IsRowApplicableToBeAssignableTagSource(rows[1]) && this.IsRowApplicableToBeAssignableTagDestination(rows[0]))
          {
            sourceRow = rows[1];
            destinationRow = rows[0];
          }
          else
          {
            throw new AssetManagementException();
          }

          // Reset so the script-driven custom columns are re-evaluated for both rows the next time
          // they are shown.
          sourceRow.CustomDataIsPopulated = false;
          destinationRow.CustomDataIsPopulated = false;

          var vaultObjectId = sourceRow.Id;
          // The drawing object must be read before its mapping is removed. The reverse map is set
          // to null rather than removed, and PopulateDrawingObjectData re-points it to the source
          // row.
          var drawingObject = this.drawingObjectsByTableRow[destinationRow];

          this.drawingObjectsByTableRow.Remove(destinationRow);
          this.tableRowsByDrawingObject[drawingObject] = null;
          
          // A destination row without a vault object is only a drawing row, so it is dropped. A
          // row that also holds a vault object keeps it and becomes OnlyInVault.
          if (destinationRow.IsObjectIdNull() || String.IsNullOrEmpty(destinationRow.ObjectId))
          {
            this.table.Rows.Remove(destinationRow);
          }
          else
          {
            this.ClearDrawingObjectData(destinationRow);
            SetTagStatus(TagSyncTagStatus.OnlyInVault, destinationRow);
          }

          // Writes the vault object's tag id into the drawing object before the grid row is
          // rebuilt from it.
          drawingObject.TagValue = vaultObjectId;

          // Moves the drawing object onto the vault row. Status is recomputed from the vault type
          // and the drawing type.
          this.PopulateDrawingObjectToVaultObjectRow(sourceRow, drawingObject);

          return new List<AssetManagementException>();
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_AssignFailed, e);
        }
      }
      finally
      {
        // Runs even on failure, so rows are never left in a modified state. A removed row becomes
        // detached.
        this.table.AcceptChanges();
      }
    }

    /// <summary>
    /// Creates the link.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="rows"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Link failed.
    /// </exception>
    IEnumerable<AssetManagementException> IAutoCadTagSyncPresenter.Link(IList<GridDataSet.TagRow> rows)
    {
      return ((IAutoCadTagSyncPresenter)this).Link(rows, m_ownerWin);
    }

    /// <summary>
    /// Creates the link.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Link failed.
    /// </exception>
    /// <seealso cref="IsRowApplicableForLink"/>
    IEnumerable<AssetManagementException> IAutoCadTagSyncPresenter.Link(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow)
    {
      if (rows == null) throw new ArgumentNullException("rows");
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        this.ClearRowErrors();
        var exceptions = new List<AssetManagementException>(rows.Count);

        foreach (var row in rows)
        {
          // Already-linked rows add a null entry, so the returned list lines up index-for-index
          // with rows.
          if (row.Referenced)
          {
            exceptions.Add(null);

            continue;
          }

          try
          {
            string error;
            var linked = this.core.DocumentLinkManager.Link(row.ObjectId, this.referencesIsIncoming, out error);

            if (linked)
            {
              row.Referenced = true;

              // A successful link moves NotLinked to Ok and MismatchFound to MismatchReferenced.
              // Vault-only and duplicate statuses are kept, and any other status is marked Error.
              switch ((TagSyncTagStatus)row.StatusNumber)
              {
                case TagSyncTagStatus.OnlyInVault:
                case TagSyncTagStatus.DuplicatesInVault:
                case TagSyncTagStatus.Duplicates:
                  break;
                
                case TagSyncTagStatus.NotLinked:
                  SetTagStatus(TagSyncTagStatus.Ok, row);

                  break;

                case TagSyncTagStatus.MismatchFound:
                  SetTagStatus(TagSyncTagStatus.MismatchReferenced, row);

                  break;

                default: 
                  SetTagStatus(TagSyncTagStatus.Error, row);

                  break;
              }
            }
            else
            {
              // The link manager's reason is shown on the row and returned as that row's
              // exception.
              row.RowError = error;
            }

            exceptions.Add(linked ? null : new AssetManagementException(error));
          }
          catch (AssetManagementException e)
          {
            exceptions.Add(e);
          }
          catch (MeridianException e)
          {
            exceptions.Add(new AssetManagementException(e.Message, e));
          }
        }

        // One commit covers all rows. A failure on one row does not undo the rows linked before
        // it.
        this.core.Commit();

        return exceptions;
      }
      catch (Exception e)
      {
        // Reached only when something other than the per-row exceptions escapes, for example a
        // failed commit.
        this.core.Rollback();

        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_LinkFailed, e);
      }
      finally
      {
        this.table.AcceptChanges();
      }
    }

    /// <summary>
    /// Removes the link.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="rows"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Unlink failed.
    /// </exception>
    /// <seealso cref="IsRowApplicableForUnlink"/>
    IEnumerable<AssetManagementException> IAutoCadTagSyncPresenter.Unlink(IList<GridDataSet.TagRow> rows)
    {
      return ((IAutoCadTagSyncPresenter)this).Unlink(rows, m_ownerWin);
    }

    /// <summary>
    /// Removes the link.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="rows"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Unlink failed.
    /// </exception>
    /// <seealso cref="IsRowApplicableForUnlink"/>
    IEnumerable<AssetManagementException> IAutoCadTagSyncPresenter.Unlink(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow)
    {
      if (rows == null) throw new ArgumentNullException("rows");


      try
      {
        var exceptions = new List<AssetManagementException>(rows.Count);

        foreach (var row in rows)
        {
          if (!row.Referenced)
          {
            exceptions.Add(null);

            continue;
          }
          
          try
          {
            // Unlinks one object at a time so each result can be attributed to this row.
            var results = this.core.DocumentLinkManager.Unlink(new List<string> { row.ObjectId }, this.referencesIsIncoming, false);
            long failureCount = 0;

            if (results != null)
            {
              foreach (var r in results)
              {
                // Every non-null result is a failure for this row, so the row is marked Error.
                if (r != null)
                {
                  row.StatusNumber = (byte)TagSyncTagStatus.Error;
                  exceptions.Add(new AssetManagementException(r.Message));
                  failureCount++;
                }
              }
            }

            // Referenced is cleared only when no failure was reported. Ok then becomes NotLinked
            // and MismatchReferenced becomes MismatchFound.
            if (failureCount == 0)
            {
              row.Referenced = false;

              exceptions.Add(null);

              switch ((TagSyncTagStatus)row.StatusNumber)
              {
                case TagSyncTagStatus.OnlyInVault:
                case TagSyncTagStatus.DuplicatesInVault:
                case TagSyncTagStatus.Duplicates:
                  break;

                case TagSyncTagStatus.Ok:
                  SetTagStatus(TagSyncTagStatus.NotLinked, row);

                  break;

                case TagSyncTagStatus.MismatchReferenced:
                  SetTagStatus(TagSyncTagStatus.MismatchFound, row);

                  break;

                case TagSyncTagStatus.CoercedReference:
                case TagSyncTagStatus.NotAssigned:
                case TagSyncTagStatus.DuplicatesInDrawing:
                default:
                  SetTagStatus(TagSyncTagStatus.Error, row);

                  break;
              }
            }
          }
          catch (AssetManagementException e)
          {
            exceptions.Add(e);
          }
          catch (MeridianException e)
          {
            exceptions.Add(new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_LinkFailed, e));
          }
        }

        this.core.Commit();

        return exceptions;
      }
      catch (Exception e)
      {
        this.core.Rollback();

        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_LinkFailed, e);
      }
    }

    /// <summary>
    /// Creates the new objects.
    /// </summary>
    /// <param name="rows">The rows.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <returns>
    /// Collection of parent exceptions.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// New objects creation failed.
    /// </exception>
    IEnumerable<AssetManagementException> IAutoCadTagSyncPresenter.CreateNewObjects(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow)
    {
      if (rows == null) throw new ArgumentNullException("rows");
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        using (var tagFactory = new TagFactory(this.core.Repository, hostWindow, this.settings, this.core.Document, null))
        {
          var tagInfos = new List<TagInfo>(rows.Count);

          foreach (var tagRow in rows)
          {
            tagInfos.Add(new TagInfo { Id = tagRow.Id, Type = tagRow.Type });
          }

          IEnumerable<AssetManagementException> exceptions;
          var createdObjects = ((ITagFactory)tagFactory).CreateTags(tagInfos, out exceptions);

          try
          {
            var documentsEnumerator = createdObjects.GetEnumerator();
            var exceptionsEnumerator = exceptions.GetEnumerator();
            var rowsEnumerator = rows.GetEnumerator();
            var result = new List<AssetManagementException>(rows.Count());
            var rowsByDocumentId = new Dictionary<string, GridDataSet.TagRow>();
            var tagIdsOfCreatedDocuments = new HashSet<string>();

            try
            {
              // Rows, created documents and exceptions are walked in step, on the assumption that
              // CreateTags returns both sequences in input order. Position n of each belongs to
              // rows[n].
              while (rowsEnumerator.MoveNext())
              {
                var moveNextDocuments = documentsEnumerator.MoveNext();
                var moveNextExceptions = exceptionsEnumerator.MoveNext();

                // Stops when both factory sequences are exhausted. Rows beyond that point are
                // padded with nulls below.
                if (!moveNextDocuments && !moveNextExceptions)
                  break;

                if (moveNextDocuments && documentsEnumerator.Current != null)
                {
                  // The created document's name becomes the search key for the re-query. Its ID
                  // maps the re-queried data back to the grid row.
                  tagIdsOfCreatedDocuments.Add(documentsEnumerator.Current.Name);
                  rowsByDocumentId[documentsEnumerator.Current.ID] = rowsEnumerator.Current;
                }

                if (moveNextExceptions && exceptionsEnumerator.Current != null)
                {
                  result.Add(exceptionsEnumerator.Current);
                }
                else
                {
                  // A row counts as linked only when the factory reported no exception at its
                  // position.
                  rowsEnumerator.Current.Referenced = true;
                  result.Add(null);
                }
              }

              // Pads the result so it has exactly one entry per input row.
              for (var i = result.Count; i < rows.Count; i++)
                  result.Add(null);

              if (tagIdsOfCreatedDocuments.Count > 0)
              {
                using (var documents = this.GetObjectsByNames(tagIdsOfCreatedDocuments, this.core.PropertyCollection.PropertyDefinitions))
                {
                  foreach (var objectData in documents.GetMultipleRowColumns(0, -1))
                  {
                    var documentId = objectData[(int)AutoProperties.ObjectId].ToString();
                    var tagId = objectData[this.AutoPropertiesCount].ToString();
                    var tableRow = rowsByDocumentId[documentId];

                    this.PopulateSingleTagTableRow(
                      tableRow,
                      tagId,
                      objectData,
                      null,
                      this.drawingObjectsByTableRow[tableRow]);
                  }
                }
              }
            }
            finally
            {
              this.table.AcceptChanges();
            }

            // Changes are committed only after every row has been rebuilt. Any failure above rolls
            // them back.
            this.core.Commit();

            return result;
          }
          catch
          {
            this.core.Rollback();

            throw;
          }
          finally
          {
            // The created documents are disposed whether or not the commit succeeded.
            foreach (var createdObject in createdObjects)
            {
              if (createdObject != null && !createdObject.IsDisposed)
              {
                createdObject.Dispose();
              }
            }
          }
        }
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_NewObjectsCreationFailed, e);
      }
    }

    /// <summary>
    /// Zooms to drawing object.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Zooming to the selected asset failed.
    /// </exception>
    void IAutoCadTagSyncPresenter.ZoomToDrawingObject(GridDataSet.TagRow row, IWin32Window hostWindow)
    {
      if (row == null) throw new ArgumentNullException("row");
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        IAutoCadAsset drawingObject;

        if (!this.drawingObjectsByTableRow.TryGetValue(row, out drawingObject) || drawingObject == null)
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_SelectedRowIsNotRelatedToDrawingObject);

        drawingObject.Zoom();
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ZoomingToDrawingObjectFailed, e);
      }
    }

    /// <summary>
    /// Edits the object.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Editing of the selected object failed.
    /// </exception>
    void IAutoCadTagSyncPresenter.EditObject(GridDataSet.TagRow row, IWin32Window hostWindow)
    {
      if (row == null) throw new ArgumentNullException("row");
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        var documentId = row.ObjectId;

        if (String.IsNullOrEmpty(documentId))
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_SelectedRowIsNotRelatedToObject);

        try
        {
          bool updateComplete = false;

          using (var fsObject = this.core.Repository.GetFSObject(documentId))
          {
            var doc = fsObject as BCDocument;

            if (doc == null)
              throw new AssetManagementException(String.Format(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_DocumentIsNotFoundInTheRepository, documentId, this.core.Repository.Name));

            var amLinkWorkSpace = new FenveTor.InnoCielo.Interop.AMLink.AMLinkWorkSpaceClass();

            try
            {
              amLinkWorkSpace.Initialise();
              // The document is taken out of its remoting proxy, because the AMLink workspace is
              // given the underlying object.
              object meridianDocument = ((ComInterceptor)RemotingServices.GetRealProxy(doc.UnderlyingObject)).TargetObject;

              try
              {
                var amLinkDoc = amLinkWorkSpace.GetAMLinkDocFromAMDoc(meridianDocument, null);

                if (amLinkDoc == null)
                  throw new AssetManagementException("Cannot get AMLinkDocument.");

                try
                {
                  // True only when the user confirmed the dialog. Only then are the changes
                  // committed.
                  updateComplete = amLinkDoc.EditAMPropertiesDlg();
                }
                finally
                {
                  FenveTor.InnoCielo.Meridian.Utils.DisposeOrRelease(null, amLinkDoc);
                }
              }
              finally
              {
                meridianDocument = null;
              }
            }
            finally
            {
              FenveTor.InnoCielo.Meridian.Utils.DisposeOrRelease(null, amLinkWorkSpace);
            }
          }

          if (updateComplete)
          {
            this.core.Commit();
          }
        }
        catch
        {
          // Any failure in the edit rolls back pending repository changes before the error is
          // wrapped.
          this.core.Rollback();

          throw;
        }
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ObjectEditFailed, e);
      }
    }

    /// <summary>
    /// Updates the hotspots.
    /// </summary>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="hostWindow"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Hotspots updating failed.
    /// </exception>
    void IAutoCadTagSyncPresenter.UpdateHotspots(IWin32Window hostWindow)
    {
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        this.documentExplorer.UpdateHotspots();
      }
      catch (AssetManagementException e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_HotspotsUpdateFailed, e);
      }
    }

    /// <summary>
    /// Sets the owner window.
    /// </summary>
    /// <param name="ownerWin">The owner win.</param>
    void IAutoCadTagSyncPresenter.SetOwnerWindow(IWin32Window ownerWin)
    {
      // Only the first non-null owner is kept for the parameterless Link and Unlink overloads. The
      // core is always updated with the one passed.
      if (m_ownerWin == null)
      { 
        m_ownerWin = ownerWin;
      }

      if (core != null)
      {
        this.core.SetOwnerWindow(ownerWin);  
      }
    }

    /// <summary>
    /// Gets the report templates.
    /// </summary>
    /// <value>
    /// The report templates.
    /// </value>
    IEnumerable<KeyValuePair<string, string>> IAutoCadTagSyncPresenter.GetReportTemplates()
    {
      if (this.settings.otherSet == null || MeridianObjectId.IsNullOrEmpty(this.settings.otherSet.tagSyncReportDocumentType))
        return null;

      var documentType = this.core.Repository.Environment.DocumentTypes[(string)this.settings.otherSet.tagSyncReportDocumentType];

      if (documentType == null)
        return null;

      try
      {
        var documentTemplatesList = new List<KeyValuePair<string, string>>();

        foreach (var documentTemplate in documentType.DocumentTemplates)
        {
          documentTemplatesList.Add(new KeyValuePair<string, string>(documentTemplate.ID, documentTemplate.DisplayName));
          // Only the ID and display name are kept, so each template can be disposed at once.
          documentTemplate.Dispose();
        }

        // Null rather than an empty list when there are no templates, as in the cases above.
        return documentTemplatesList.Count > 0 ? documentTemplatesList : null;
      }
      finally
      {
        documentType.Dispose();
      }
    }
    
    /// <summary>
    /// Sends the report to Excel.
    /// </summary>
    /// <param name="templateId">The template id.</param>
    /// <param name="rows">The rows.</param>
    /// <param name="sortColumnName">Name of the sort column.</param>
    /// <param name="descendingSort">if set to <c>true</c> then sort in descending order.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <remarks>
    /// <paramref name="sortColumnName"/> should be null or empty if sorting should be performed by logical status of tag and type of drawing object.
    /// </remarks>
    /// <exception cref="ArgumentNullException">
    /// Any of argumenta is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Sending report to Excel failed.
    /// </exception>
    void IAutoCadTagSyncPresenter.SendReportToExcel(string templateId, IList<GridDataSet.TagRow> rows, string sortColumnName, bool descendingSort, IWin32Window hostWindow)
    {
      if (rows == null) throw new ArgumentNullException("rows");
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      try
      {
        string templatePath;
        
        // An empty template id means no template, so the report goes to a plain workbook.
        if (!String.IsNullOrEmpty(templateId))
        {
          using (var documentType = this.core.Repository.Environment.DocumentTypes[(string)this.settings.otherSet.tagSyncReportDocumentType])
          {
            if (documentType == null)
              throw new AssetManagementException(String.Format(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotGetReportTemplatesDocumentType, null, this.core.Repository.Name, this.core.Repository.User, (string)this.settings.otherSet.tagSyncReportDocumentType));

            try
            {
              using (var documentTemplate = documentType.GetDocumentTemplate(templateId))
              {
                using (var documentTemplateUI = new BCDocumentTemplateUI(documentTemplate))
                {
                  templatePath = documentTemplateUI.Location(CacheSyncKind.cspGet);
                }
              }
            }
            catch (Exception e)
            {
              throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotGetReportTemplate, e);
            }
          }
        }
        else
        {
          templatePath = null;
        }
        
        Excel.Application excel = null;
        try
        {
          excel = new Excel.Application();
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotStartExcel, e);
        }

        // The finally below releases the Excel reference until its count reaches zero, whether or
        // not the report succeeded.
        try
        {
          var currentCulture = Thread.CurrentThread.CurrentCulture;
          
          // All Excel work runs under a fixed en-US culture whatever the user's locale. The
          // finally restores the caller's culture.
          Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
          try
          {
            if (!String.IsNullOrEmpty(sortColumnName))
            {
              var sortColumnIndex = this.table.Columns.IndexOf(sortColumnName);

              // IndexOf returns -1 for an unknown column name.
              if (sortColumnIndex == -1)
                throw new AssetManagementException(String.Format(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotFindColumnToSortReportRecords, sortColumnName));

              var da = new List<GridDataSet.TagRow>(rows);

              // Nulls sort before all values when ascending and after them when descending. Two
              // non-null values that are not IComparable count as equal. For example, [null, "B",
              // "A"] gives null, "A", "B" ascending and "B", "A", null descending.
              da.Sort((x, y) =>
                (x.IsNull(sortColumnIndex))
                  ? ((y.IsNull(sortColumnIndex)) ? 0 : ((descendingSort) ? 1 : -1))
                  : ((y.IsNull(sortColumnIndex))
                      ? ((descendingSort) ? -1 : 1)
                      : ((!(x[sortColumnIndex] is IComparable))
                          ? 0
                          : ((descendingSort) ? (y[sortColumnIndex] as IComparable).CompareTo(x[sortColumnIndex]) : (x[sortColumnIndex] as IComparable).CompareTo(y[sortColumnIndex])))));

              rows = da;
            }
            else if (descendingSort)
            {
              // Without a sort column, descending just reverses the order the rows were passed in.
              var da = new List<GridDataSet.TagRow>(rows);

              da.Reverse();

              rows = da;
            }
            
            if (!String.IsNullOrEmpty(templatePath))
            {
              this.SendReportToTemplate(excel, templatePath, rows, hostWindow);
            }
            else
            {
              this.SendReportToSimpleWorkbook(excel, rows, hostWindow);
            }
          }
          finally
          {
            Thread.CurrentThread.CurrentCulture = currentCulture;
          }

          // Handing control to the user keeps Excel open for them after the reference is released
          // below.
          excel.Visible = true;
          excel.UserControl = true;
        }
        finally
        {
          while (System.Runtime.InteropServices.Marshal.IsComObject(excel) && System.Runtime.InteropServices.Marshal.ReleaseComObject(excel) > 0) ;

          excel = null;
        }
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_SendingReportToExcelFailed, e);
      }
    }

    #endregion

    private void LoadCustomizationSettings()
    {
      using (var servicesContext = new BCServiceProvider(this.core.Repository))
      using (var metadataContext = new BCSMetadata(servicesContext))
      {
        try
        {
          var headers = metadataContext.EvaluateScriptExpression("AMMGetCustomColumnHeaders");

          if (headers != null)
          {
            // A script result that is not an object array adds no columns.
            var hr = headers as object[];

            if (hr != null)
            {
              var i = -1;
              
              foreach (var header in hr)
              {
                var h = header as string;

                if (h != null)
                {
                  this.customColumnHeaders.Add(h);

                  // Columns are named CC#00, CC#01 and so on, counting only string headers.
                  // Headers {"Area", 5, "Owner"} give CC#00 "Area" and CC#01 "Owner".
                  var dataColumn = new DataColumn(String.Format("CC#{0:D2}", ++i), typeof(string));

                  dataColumn.Caption = h;
                  // Marks the column as custom under the key CustomColumnAttributeName, so the
                  // view can tell it apart from the fixed columns.
                  dataColumn.ExtendedProperties[((IAutoCadTagSyncPresenter)this).CustomColumnAttributeName] = true;
                  
                  this.table.Columns.Add(dataColumn);
                  this.customDataColumns.Add(dataColumn);
                }
              }
            }
          }
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_LoadingOfCustomColumnHeadersFailed, e);
        }

        try
        {
          var proprtiesToBeRequested = metadataContext.EvaluateScriptExpression("AMMPropertiesToBeRequested");

          if (proprtiesToBeRequested != null)
          {
            var pr = proprtiesToBeRequested as object[];

            if (pr != null)
            {
              foreach (var propretyToBeRequested in pr)
              {
                var n = propretyToBeRequested as string;

                if (n != null)
                {
                  this.propertiesToBeRequested.Add(n);
                }
              }
            }
          }
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_LoadingOfPropertiesToBeRequestedFailed, e);
        }
      }
    }

    /// <summary>
    /// Refreshes the table.
    /// </summary>
    /// <exception cref="AssetManagementException">Operation failed.</exception>
    private void RefreshTable()
    {
      this.ClearData();

      try
      {
        if (this.core.PropertyCollection.PropertyDefinitions == null)
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotGetStoredPropertyDefCollection);

        // The union of tag ids from the drawing and from referenced vault objects. Each one yields
        // at least one row.
        var tagIds = new HashSet<string>();

        this.drawingObjectCollection = this.documentExplorer.GetAssetCollection();

        var drawingObjectsByTagId = new Dictionary<string, IList<IAutoCadAsset>>();
        
        // Drawing objects are grouped by tag value. Several objects with one tag become drawing
        // duplicates.
        for (var i = 0; i < this.drawingObjectCollection.Count; i++)
        {
          var drawingObject = this.drawingObjectCollection[i];
          var tagId = drawingObject.TagValue;
          
          tagIds.Add(tagId);

          IList<IAutoCadAsset> drawingObjectsList;

          if (drawingObjectsByTagId.TryGetValue(tagId, out drawingObjectsList) == false)
          {
            drawingObjectsList = new List<IAutoCadAsset>();
            drawingObjectsByTagId[tagId] = drawingObjectsList;
          }

          drawingObjectsList.Add(drawingObject);
        }

        using (var referencedDocuments = FenveTor.AssetManagement.Models.Utilities.GetReferencedDocuments(
          this.core.Repository,
          this.core.Document.Name,
          this.core.DocRefType,
          new List<BCDocumentType> { this.core.TagDocumentType },
          this.referencesIsIncoming,
          this.core.PropertyCollection.PropertyDefinitions))
        {
          var referencedObjectsDataByTagId = new Dictionary<string, IList<object[]>>();
          // Document IDs are compared ordinally.
          var referencedObjectIds = new HashSet<string>(StringComparer.Ordinal);

          foreach (var objectData in referencedDocuments.GetMultipleRowColumns(0, -1))
          {
            var documentId = objectData[(int)AutoProperties.ObjectId].ToString();

            referencedObjectIds.Add(documentId);

            // The query's columns are the four AutoProperties (indexes 0 to 3), then the tag id at
            // AutoPropertiesCount (4), then the type at AutoPropertiesCount + 1 (5). Adding a
            // member to AutoProperties moves both indexes.
            var tagId = objectData[this.AutoPropertiesCount].ToString();

            tagIds.Add(tagId);

            IList<object[]> objectsDataList;

            if (referencedObjectsDataByTagId.TryGetValue(tagId, out objectsDataList) == false)
            {
              objectsDataList = new List<object[]>();
              referencedObjectsDataByTagId[tagId] = objectsDataList;
            }

            objectsDataList.Add(objectData);
          }

          // With no tag ids at all, the table stays empty after ClearData.
          if (tagIds.Count <= 0)
            return;

          // Empty tag ids are left out of the vault search. Drawing objects with an empty tag
          // still get rows through drawingObjectsByTagId.
          using (var notReferencedDocuments = this.GetObjectsByTagIds(tagIds.Cast<string>().Where(TagId => !String.IsNullOrEmpty(TagId)), this.core.PropertyCollection.PropertyDefinitions))
          {
            var notReferencedObjectsDataByTagId = new Dictionary<string, IList<object[]>>();

            foreach (var objectData in notReferencedDocuments.GetMultipleRowColumns(0, -1))
            {
              var documentId = objectData[(int)AutoProperties.ObjectId].ToString();

              // A vault object already found among the referenced documents also matches the tag
              // search. It is skipped here so it is not counted twice in the set size.
              if (referencedObjectIds.Contains(documentId))
                continue;

              var tagId = objectData[this.AutoPropertiesCount].ToString();

              IList<object[]> objectsDataList;

              if (notReferencedObjectsDataByTagId.TryGetValue(tagId, out objectsDataList) == false)
              {
                objectsDataList = new List<object[]>();
                notReferencedObjectsDataByTagId[tagId] = objectsDataList;
              }

              objectsDataList.Add(objectData);
            }

            this.PopulateTable(tagIds, referencedObjectsDataByTagId, notReferencedObjectsDataByTagId, drawingObjectsByTagId);
          }
        }
      }
      catch
      {
        // Partial data is discarded so the table and the maps never hold a half-built state.
        this.ClearData();

        throw;
      }
    }

    /// <summary>
    /// Clears the data.
    /// </summary>
    private void ClearData()
    {
      // The maps are cleared before the drawing objects they point to are disposed.
      this.tableRowsByDrawingObject.Clear();
      this.drawingObjectsByTableRow.Clear();

      if (this.drawingObjectCollection != null)
      {
        this.drawingObjectCollection.Dispose();
      }

      this.table.Rows.Clear();
    }

    /// <summary>
    /// Clears the row errors.
    /// </summary>
    private void ClearRowErrors()
    {
      foreach (var r in this.table.Rows)
      {
        ((GridDataSet.TagRow)r).RowError = null;
      }
    }

    /// <summary>
    /// Populates the table.
    /// </summary>
    /// <param name="tagIds">The tag ids.</param>
    /// <param name="referencedObjectsDataByTagId">The referenced objects data by tag id.</param>
    /// <param name="notReferencedObjectsDataByTagId">The not referenced objects data by tag id.</param>
    /// <param name="drawingObjectsByTagId">The drawing objects by tag id.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    private void PopulateTable(
      HashSet<string> tagIds,
      Dictionary<string, IList<object[]>> referencedObjectsDataByTagId,
      Dictionary<string, IList<object[]>> notReferencedObjectsDataByTagId,
      Dictionary<string, IList<IAutoCadAsset>> drawingObjectsByTagId)
    {
      if (tagIds == null) throw new ArgumentNullException("tagIds");
      if (referencedObjectsDataByTagId == null) throw new ArgumentNullException("referencedObjectsDataByTagId");
      if (notReferencedObjectsDataByTagId == null) throw new ArgumentNullException("notReferencedObjectsDataByTagId");
      if (drawingObjectsByTagId == null) throw new ArgumentNullException("drawingObjectsByTagId");

      try
      {
        using (var servicesContext = new BCServiceProvider(this.core.Repository))
        using (var metadataContext = new BCSMetadata(servicesContext))
        {
          var orderedTagIds = new List<string>(tagIds);

          // Tag groups appear in sorted tag id order, using the default string comparer of the
          // current culture.
          orderedTagIds.Sort();

          foreach (var tagId in orderedTagIds)
          {
            var referencedObjectsCount = referencedObjectsDataByTagId.ContainsKey(tagId) ? referencedObjectsDataByTagId[tagId].Count : 0;
            var notReferencedObjectsCount = notReferencedObjectsDataByTagId.ContainsKey(tagId) ? notReferencedObjectsDataByTagId[tagId].Count : 0;
            var setSize = referencedObjectsCount + notReferencedObjectsCount;
            // A tag's vault set is its referenced objects plus its unreferenced objects: 0 gives
            // Nothing, 1 gives Single, more gives Multy. For example, one referenced and one
            // unreferenced object with tag "P-1" give 2, so Multy.
            var objectsSetState = (setSize < 1) ? TagSetState.Nothing : ((setSize == 1) ? TagSetState.Single : TagSetState.Multy);
            var referencedDocumentsCount = drawingObjectsByTagId.ContainsKey(tagId) ? drawingObjectsByTagId[tagId].Count : 0;
            var duplicatedReferencedDocumentsSetState = (referencedDocumentsCount < 1) ? TagSetState.Nothing : ((referencedDocumentsCount == 1) ? TagSetState.Single : TagSetState.Multy);

            // Only when neither side has duplicates does the tag get one row, combining at most
            // one vault object with at most one drawing object. Otherwise every object gets its
            // own row.
            if (objectsSetState != TagSetState.Multy && duplicatedReferencedDocumentsSetState != TagSetState.Multy)
            {
              var tableRow = this.table.NewTagRow();

              this.PopulateSingleTagTableRow(
                tableRow,
                tagId,
                (referencedObjectsCount > 0) ? referencedObjectsDataByTagId[tagId][0] : null,
                (notReferencedObjectsCount > 0) ? notReferencedObjectsDataByTagId[tagId][0] : null,
                (referencedDocumentsCount > 0) ? drawingObjectsByTagId[tagId][0] : null);

              this.table.Rows.Add(tableRow);
            }
            else
            {
              // Duplicates on both sides give Duplicates. Vault-only duplicates give
              // DuplicatesInVault. Drawing-only duplicates give DuplicatesInDrawing.
              var status = (objectsSetState == TagSetState.Multy && duplicatedReferencedDocumentsSetState == TagSetState.Multy)
                ? TagSyncTagStatus.Duplicates
                : ((objectsSetState == TagSetState.Multy)
                    ? TagSyncTagStatus.DuplicatesInVault
                    : TagSyncTagStatus.DuplicatesInDrawing);

              if (referencedObjectsCount > 0)
              {
                foreach (var objectData in referencedObjectsDataByTagId[tagId])
                {
                  var tableRow = this.table.NewTagRow();

                  tableRow.Id = tagId;

                  this.PopulateVaultObjectData(
                    tableRow,
                    objectData,
                    (String.IsNullOrEmpty(tagId) || tagId.Contains('?')) ? TagSyncTagStatus.NotAssigned : status,
                    true);

                  tableRow.Type = tableRow.TypeInVault;
                  this.table.Rows.Add(tableRow);
                }
              }

              if (notReferencedObjectsCount > 0)
              {
                foreach (var objectData in notReferencedObjectsDataByTagId[tagId])
                {
                  var tableRow = this.table.NewTagRow();

                  tableRow.Id = tagId;

                  this.PopulateVaultObjectData(
                    tableRow,
                    objectData,
                    (String.IsNullOrEmpty(tagId) || tagId.Contains('?')) ? TagSyncTagStatus.NotAssigned : status,
                    false);

                  tableRow.Type = tableRow.TypeInVault;
                  this.table.Rows.Add(tableRow);
                }
              }

              if (referencedDocumentsCount > 0)
              {
                foreach (var drawingObject in drawingObjectsByTagId[tagId])
                {
                  var tableRow = this.table.NewTagRow();

                  tableRow.Id = tagId;

                  this.PopulateDrawingObjectData(
                    tableRow,
                    drawingObject,
                    (String.IsNullOrEmpty(tagId) || tagId.Contains('?')) ? TagSyncTagStatus.NotAssigned : status);

                  tableRow.Type = tableRow.TypeInFile;
                  this.table.Rows.Add(tableRow);
                }
              }
            }
          }
        }
      }
      finally
      {
        this.table.AcceptChanges();
      }
    }

    /// <summary>
    /// Populates the single tag table row.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <param name="tagId">The tag id.</param>
    /// <param name="referencedVaultObjectData">The referenced vault object data.</param>
    /// <param name="notReferencedVaultObjectData">The not referenced vault object data.</param>
    /// <param name="drawingObject">The drawing object.</param>
    /// <returns>
    /// Table row.
    /// </returns>
    /// <remarks>
    /// Tag status will be resolved by the specified parameters.
    /// </remarks>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="tableRow"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// The row relates neither to a vault object nor to a drawing object.
    /// </exception>
    private GridDataSet.TagRow PopulateSingleTagTableRow(
      GridDataSet.TagRow tableRow,
      string tagId,
      object[] referencedVaultObjectData,
      object[] notReferencedVaultObjectData,
      IAutoCadAsset drawingObject)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");

      tableRow.Id = tagId;

      var objectDdata = (referencedVaultObjectData != null) ? referencedVaultObjectData : notReferencedVaultObjectData;

      if (objectDdata != null)
      {
        this.PopulateVaultObjectData(
          tableRow,
          objectDdata,
          TagSyncTagStatus.NotDefined,
          (referencedVaultObjectData != null));
      }

      if (drawingObject != null)
      {
        this.PopulateDrawingObjectData(
          tableRow,
          drawingObject,
          TagSyncTagStatus.NotDefined);
      }

      // set Type value for sorting purposes
      var str = String.Empty;
      var vaultType = (!tableRow.IsTypeInVaultNull() && !String.IsNullOrEmpty(tableRow.TypeInVault)) ? tableRow.TypeInVault : String.Empty;
      var drawingType = (!tableRow.IsTypeInFileNull() && !String.IsNullOrEmpty(tableRow.TypeInFile)) ? tableRow.TypeInFile : String.Empty;

      // The combined Type drives sorting. With vault "Pump" and drawing "Valve" on a matched row
      // it is "Pump / Valve". A vault-only "Pump" stays "Pump", and a drawing-only "Valve" becomes
      // "Valve" with no separator.
      str = vaultType;

      if (String.CompareOrdinal(vaultType, drawingType) != 0)
      {
        if (tableRow.ExistsInFile && !tableRow.IsObjectIdNull() && !String.IsNullOrEmpty(tableRow.ObjectId))
        {
          str += " / ";
        }

        if (!String.IsNullOrEmpty(drawingType))
        {
          str += drawingType;
        }
      }

      tableRow.Type = str;

      var status = TagSyncTagStatus.NotDefined;

      // row status

      if (tableRow.ExistsInFile && !tableRow.IsObjectIdNull() && !String.IsNullOrEmpty(tableRow.ObjectId))
      {
        if (vaultType.Equals(drawingType, StringComparison.Ordinal))
        {
          status = (tableRow.Referenced) ? TagSyncTagStatus.Ok : TagSyncTagStatus.NotLinked;
        }
        else
        {
          status = (tableRow.Referenced) ? TagSyncTagStatus.MismatchReferenced : TagSyncTagStatus.MismatchFound;
        }
      }
      else if (!tableRow.IsObjectIdNull() && !String.IsNullOrEmpty(tableRow.ObjectId))
      {
        status = (String.IsNullOrEmpty(tagId) || tagId.Contains('?')) ? TagSyncTagStatus.NotAssigned : TagSyncTagStatus.OnlyInVault;
      }
      else if (tableRow.ExistsInFile)
      {
        status = (String.IsNullOrEmpty(tagId) || tagId.Contains('?')) ? TagSyncTagStatus.NotAssigned : TagSyncTagStatus.OnlyInDocument;
      }
      else
      {
        // Every tag id passed by PopulateTable came from a vault object or a drawing object, so
        // this is reached only when a caller passes neither.
        throw new AssetManagementException();
      }
      
      SetTagStatus(status, tableRow);

      return tableRow;
    }

    /// <summary>
    /// Populates the vault object data.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <param name="vaultObjectData">The vault object data.</param>
    /// <param name="status">The status.</param>
    /// <param name="objectIsReferenced">if set to <c>true</c> then the object is referenced in drawing.</param>
    /// <returns>
    /// The table row.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    private GridDataSet.TagRow PopulateVaultObjectData(GridDataSet.TagRow tableRow, object[] vaultObjectData, TagSyncTagStatus status, bool objectIsReferenced)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");
      if (vaultObjectData == null) throw new ArgumentNullException("vaultObjectData");

      tableRow.CustomDataIsPopulated = false;

      // Uses columns 0, 2 and 3. The ClassId column (1) is not read here.
      tableRow.ObjectId = vaultObjectData[(int)AutoProperties.ObjectId].ToString();
      tableRow.ObjectName = vaultObjectData[(int)AutoProperties.InternalName].ToString();
      tableRow.ObjectDisplayName = vaultObjectData[(int)AutoProperties.DisplayName].ToString();
      tableRow.Referenced = objectIsReferenced;

      // The vault type column follows the tag id column, at AutoPropertiesCount + 1 (5).
      tableRow.TypeInVault = vaultObjectData[this.AutoPropertiesCount + 1].ToString();

      if (status != TagSyncTagStatus.NotDefined)
      {
        SetTagStatus(status, tableRow);
      }

      return tableRow;
    }

    /// <summary>
    /// Populates the referenced document data.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <param name="drawingObject">The drawing object.</param>
    /// <param name="status">The status.</param>
    /// <returns>
    /// The table row.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    private GridDataSet.TagRow PopulateDrawingObjectData(GridDataSet.TagRow tableRow, IAutoCadAsset drawingObject, TagSyncTagStatus status)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");
      if (drawingObject == null) throw new ArgumentNullException("drawingObject");

      tableRow.CustomDataIsPopulated = false;

      tableRow.ExistsInFile = true;

      // Both maps are kept in step. Mapping a drawing object again overwrites its previous row.
      this.tableRowsByDrawingObject[drawingObject] = tableRow;
      this.drawingObjectsByTableRow[tableRow] = drawingObject;

      tableRow.TypeInFile = drawingObject.TagType;

      if (status != TagSyncTagStatus.NotDefined)
      {
        SetTagStatus(status, tableRow);
      }

      return tableRow;
    }

    /// <summary>
    /// Clears the reference document data.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <returns>
    /// The table row.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    private GridDataSet.TagRow ClearDrawingObjectData(GridDataSet.TagRow tableRow)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");

      tableRow.CustomDataIsPopulated = false;

      tableRow.ExistsInFile = false;
      tableRow.TypeInFile = null;
      tableRow.Type = tableRow.TypeInVault;

      SetTagStatus(TagSyncTagStatus.OnlyInVault, tableRow);

      return tableRow;
    }

    /// <summary>
    /// Populates the drawing object to vault object row.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <param name="drawingObject">The drawing object.</param>
    /// <returns>
    /// The table row.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="ArgumentException">
    /// <paramref name="tableRow"/> doesn't contain object id.
    /// </exception>
    private GridDataSet.TagRow PopulateDrawingObjectToVaultObjectRow(GridDataSet.TagRow tableRow, IAutoCadAsset drawingObject)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");
      if (drawingObject == null) throw new ArgumentNullException("drawingObject");
      if (tableRow.IsObjectIdNull() || String.IsNullOrEmpty(tableRow.ObjectId))
        throw new ArgumentException("tableRow");

      tableRow.CustomDataIsPopulated = false;

      // Clears any previous drawing data before the new drawing object is attached and mapped in
      // both directions.
      this.ClearDrawingObjectData(tableRow);
      this.PopulateDrawingObjectData(tableRow, drawingObject, TagSyncTagStatus.NotDefined);

      var str = String.Empty;
      var vaultType = (!tableRow.IsTypeInVaultNull() && !String.IsNullOrEmpty(tableRow.TypeInVault)) ? tableRow.TypeInVault : String.Empty;
      var drawingType = (!tableRow.IsTypeInFileNull() && !String.IsNullOrEmpty(tableRow.TypeInFile)) ? tableRow.TypeInFile : String.Empty;

      str = vaultType;

      // Here the separator is added whenever the types differ, for example "Pump" and "Valve" give
      // "Pump / Valve".
      if (String.CompareOrdinal(vaultType, drawingType) != 0)
      {
        str += " / ";

        if (!String.IsNullOrEmpty(drawingType))
        {
          str += drawingType;
        }
      }

      tableRow.Type = str;

      SetTagStatus(
        vaultType.Equals(drawingType, StringComparison.Ordinal)
          ? (tableRow.Referenced) ? TagSyncTagStatus.Ok : TagSyncTagStatus.NotLinked
          : (tableRow.Referenced) ? TagSyncTagStatus.MismatchReferenced : TagSyncTagStatus.MismatchFound,
        tableRow);

      return tableRow;
    }
    
    /// <summary>
    /// Populates the tag table custom columns.
    /// </summary>
    /// <param name="tableRow">The tag table row.</param>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="tableRow"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    void IAutoCadTagSyncPresenter.PopulateCustomColumns(GridDataSet.TagRow tableRow)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");

      if (tableRow.CustomDataIsPopulated == false)
      {
        tableRow.CustomDataIsPopulated = true;

       IAutoCadAsset drawingObject;

       this.drawingObjectsByTableRow.TryGetValue(tableRow, out drawingObject);

       this.PopulateCustomColumns(tableRow, drawingObject, this.core.Metadata);

        // Keeps computed custom values from marking the row as modified.
        tableRow.AcceptChanges();
      }
    }

    /// <summary>
    /// Populates custom columns of the specified tag table row.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <param name="drawingObject">The drawing object.</param>
    /// <param name="metadata">The script metadata.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Evaluation failed.
    /// </exception>
    private void PopulateCustomColumns(GridDataSet.TagRow tableRow, IAutoCadAsset drawingObject, BCSMetadata metadata)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");
      if (metadata == null) throw new ArgumentNullException("metadata");

      try
      {
        // The script argument layout is [tag id, status number, [object id, referenced], drawing
        // properties or null]. Scripts depend on this order.
        var args = new object[]
        {
          tableRow.Id,
          tableRow.StatusNumber,
          new object[] { tableRow.ObjectId, tableRow.Referenced },
          (drawingObject != null) ? this.GetDrawingObjectProperties(drawingObject) : null,
        };

        var result = metadata.EvaluateScriptExpression("AMMGetCustomColumnValues", args);

        if (result != null && result is object[])
        {
          var results = (object[])result;
          var resultsEnumerator = results.GetEnumerator();
          var customColumnsEnumerator = this.customDataColumns.GetEnumerator();
          
          // Results are paired with custom columns by position. Extras on either side are ignored.
          while (resultsEnumerator.MoveNext() && customColumnsEnumerator.MoveNext())
          {
            var r = (resultsEnumerator.Current != null) ? resultsEnumerator.Current.ToString() : null;

            tableRow[customColumnsEnumerator.Current] = r;
          }
        }
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CustomColumnValuesScriptFailed, e);
      }
    }

    /// <summary>
    /// Determines whether the specified row is applicable to be assignable tag source.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the specified row is applicable to be assignable tag source.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    private bool IsRowApplicableToBeAssignableTagSource(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      // A source must hold a vault object and have no drawing object or duplicates, which is what
      // OnlyInVault means.
      return !row.IsObjectIdNull() && !String.IsNullOrEmpty(row.ObjectId) && row.StatusNumber == (byte)TagSyncTagStatus.OnlyInVault;
    }

    /// <summary>
    /// Determines whether the specified row is applicable to be assignable tag destination.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <returns>
    /// Value indicating weather or not the specified row is applicable to be assignable tag destination.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="row"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    private bool IsRowApplicableToBeAssignableTagDestination(GridDataSet.TagRow row)
    {
      if (row == null) throw new ArgumentNullException("row");

      // A destination must have a drawing object. Ok and OnlyInVault rows are excluded by the
      // switch below.
      if (!row.ExistsInFile)
        return false;

      switch ((TagSyncTagStatus)row.StatusNumber)
      {
        case TagSyncTagStatus.NotLinked:
        case TagSyncTagStatus.OnlyInDocument:
        case TagSyncTagStatus.MismatchFound:
        case TagSyncTagStatus.MismatchReferenced:
        case TagSyncTagStatus.NotAssigned:
        case TagSyncTagStatus.DuplicatesInVault:
        case TagSyncTagStatus.DuplicatesInDrawing:
        case TagSyncTagStatus.Duplicates:
          break;

        default:
          return false;
      }
      return true;
    }

    /// <summary>
    /// Gets the custom properties of a drawing object.
    /// </summary>
    /// <param name="drawingObject">The drawing object.</param>
    /// <returns>
    /// The custom properties of the specified drawing object.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="drawingObject"/>is a null reference(Nothing in Visual Basic).
    /// </exception>
    private object[] GetDrawingObjectProperties(IAutoCadAsset drawingObject)
    {
      if (drawingObject == null) throw new ArgumentNullException("drawingObject");

      var results = new List<object>();

      // The layout is [TagType, X, Y, Layer, values of the requested properties or null]. Scripts
      // depend on this order.
      results.Add(drawingObject.TagType);
      results.Add(drawingObject.X);
      results.Add(drawingObject.Y);
      results.Add(drawingObject.Layer);

      if (this.propertiesToBeRequested.Count > 0)
      {
        var list = new List<object>(this.propertiesToBeRequested.Count);

        foreach (var n in this.propertiesToBeRequested)
        {
          // A property missing on the drawing object gives a null in its position, so the
          // positions stay aligned with propertiesToBeRequested.
          list.Add(drawingObject.IsPropertyExist(n) ? drawingObject.TryGetPropertyValue(n) : null);
        }

        results.Add(list.ToArray());
      }
      else
      {
        results.Add(null);
      }

      return results.ToArray();
    }

    /// <summary>
    /// Sets the tag status.
    /// </summary>
    /// <param name="status">The status.</param>
    /// <param name="row">The row.</param>
    private static void SetTagStatus(TagSyncTagStatus status, GridDataSet.TagRow row)
    {
      row.StatusNumber = (byte)status;
      row.Status = TagStatusToString(status);
    }

    /// <summary>
    /// Sends the report to template.
    /// </summary>
    /// <param name="excel">The excel.</param>
    /// <param name="templatePath">The template path.</param>
    /// <param name="tableRows">The table rows.</param>
    /// <param name="hostWindow">The host window.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="ArgumentException">
    /// <paramref name="templatePath"/> is undefined.
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Sending report to Excel template failed.
    /// </exception>
    private void SendReportToTemplate(Excel.Application excel, string templatePath, IList<GridDataSet.TagRow> tableRows, IWin32Window hostWindow)
    {
      if (excel == null) throw new ArgumentNullException("excel");
      if (String.IsNullOrEmpty(templatePath)) throw new ArgumentException("templatePath");
      if (hostWindow == null) throw new ArgumentNullException("hostWindow");

      Excel._Workbook workbook;
      
      try
      {
        // Creates a new workbook based on the template, so the template file itself is not written
        // to.
        workbook = excel.Workbooks.Add(templatePath);
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotCreateExcelWorkbook, e);
      }
      
      try
      {
        // Custom column values are evaluated for every row before the report script runs.
        foreach (var tableRow in tableRows)
        {
          ((IAutoCadTagSyncPresenter)this).PopulateCustomColumns(tableRow);
        }

        using (var servicesContext = new BCServiceProvider(this.core.Repository))
        using (var metadataContext = new BCSMetadata(servicesContext, this.core.Document, hostWindow))
        {
          object[] accumulatedData = null;
          
          // The AMMTable range is required only when there are rows. AMMHeaderFooter is always
          // required.
          if (tableRows != null && tableRows.Count > 0)
          {
            Excel.Name table;

            try
            {
              table = workbook.Names.Item("AMMTable");
            }
            catch (Exception e)
            {
              throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotFindReportTableRange, e);
            }

            try
            {
              // "#REF!" in a name's formula means its cells were deleted from the template.
              if (table.Value.Contains("#REF!"))
                throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ReportTableRangeIsNotDefined);

              var tableRange = (Excel.Range)table.RefersToRange;

              try
              {
                tableRange.Cells[1, 1].Select();

                // The range is resized to one row per table row. With 3 template rows and 5 table
                // rows, 2 rows are inserted above the last template row, taking formatting from
                // above. With 3 template rows and 1 table row, rows 2 and 3 are deleted.
                if (tableRange.Rows.Count < tableRows.Count)
                {
                  tableRange.Offset[tableRange.Rows.Count - 1].Resize[tableRows.Count - tableRange.Rows.Count].Insert(
                      Excel.XlInsertShiftDirection.xlShiftDown,
                      Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove);
                }
                else if (tableRange.Rows.Count > tableRows.Count)
                {
                  tableRange.Offset[1].Resize[tableRange.Rows.Count - tableRows.Count].Delete(Excel.XlDeleteShiftDirection.xlShiftUp);
                }

                var rowRangeForEachRow = tableRange.Offset[tableRange.Rows.Count - 1].Resize[tableRows.Count];

                try
                {
                  for (var i = 0; i < tableRange.Rows.Count; i++)
                  {
                    // Row i of the table range (zero-based offset), one row high.
                    var rowRange = tableRange.Offset[i].Resize[1];

                    try
                    {
                      // accumulatedData is carried from row to row and finally into the header and
                      // footer script, which lets the script total values across rows.
                      this.PopulateReportRow(tableRows[i], rowRange, metadataContext, ref accumulatedData);
                    }
                    finally
                    {
                      while (System.Runtime.InteropServices.Marshal.IsComObject(rowRange) && System.Runtime.InteropServices.Marshal.ReleaseComObject(rowRange) > 0) ;

                      rowRange = null;
                    }
                  }
                }
                finally
                {
                  while (System.Runtime.InteropServices.Marshal.IsComObject(rowRangeForEachRow) && System.Runtime.InteropServices.Marshal.ReleaseComObject(rowRangeForEachRow) > 0) ;

                  rowRangeForEachRow = null;
                }
              }
              finally
              {
                while (System.Runtime.InteropServices.Marshal.IsComObject(tableRange) && System.Runtime.InteropServices.Marshal.ReleaseComObject(tableRange) > 0) ;

                tableRange = null;
              }
            }
            finally
            {
              while (System.Runtime.InteropServices.Marshal.IsComObject(table) && System.Runtime.InteropServices.Marshal.ReleaseComObject(table) > 0) ;

              table = null;
            }
          }

          Excel.Name headerFooter;

          try
          {
            headerFooter = workbook.Names.Item("AMMHeaderFooter");
          }
          catch (Exception e)
          {
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotFindReportHeaderAndFooterRange, e);
          }
          
          if (headerFooter.Value.Contains("#REF!"))
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ReportHeaderAndFooterRangeIsNotDefined);

          var headerFooterRange = (Excel.Range)headerFooter.RefersToRange;

          try
          {
            this.PopulateHeaderAndFooter(headerFooterRange, metadataContext, accumulatedData);
          }
          finally
          {
            while (System.Runtime.InteropServices.Marshal.IsComObject(headerFooterRange) && System.Runtime.InteropServices.Marshal.ReleaseComObject(headerFooterRange) > 0) ;

            headerFooterRange = null;
          }
        }
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_SendingReportToExcelTemplateFailed, e);
      }
      finally
      {
        while (System.Runtime.InteropServices.Marshal.IsComObject(workbook) && System.Runtime.InteropServices.Marshal.ReleaseComObject(workbook) > 0) ;

        workbook = null;
      }
    }

    /// <summary>
    /// Populates the headers and footers.
    /// </summary>
    /// <param name="headerFooterRange">The header footer range.</param>
    /// <param name="metadata">The script metadata.</param>
    /// <param name="accumulatedData">The accumulated data.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Evaluation failed.
    /// </exception>
    private void PopulateHeaderAndFooter(Excel.Range headerFooterRange, BCSMetadata metadata, object[] accumulatedData)
    {
      if (headerFooterRange == null) throw new ArgumentNullException("tableRow");
      if (metadata == null) throw new ArgumentNullException("metadata");

      // The header and footer script receives only the data accumulated over all report rows.
      var result = metadata.EvaluateScriptExpression("AMMGetReportCustomHeaderValues", new object[] { accumulatedData });

      if (result != null && result is object[])
      {
        var results = (object[])result;
        var resultsEnumerator = results.GetEnumerator();
        var areas = (Excel.Areas)headerFooterRange.Areas;

        try
        {
          // Values fill the cells of each area of the named range in order and stop when the
          // values run out.
          for (var i = 1; i <= areas.Count; i++)
          {
            var area = (Excel.Range)areas[i];

            try
            {
              for (var j = 1; j <= area.Cells.Count && resultsEnumerator.MoveNext(); j++)
              {
                area.Cells[j, Type.Missing] = resultsEnumerator.Current;
              }
            }
            finally
            {
              while (System.Runtime.InteropServices.Marshal.IsComObject(area) && System.Runtime.InteropServices.Marshal.ReleaseComObject(area) > 0) ;

              area = null;
            }
          }
        }
        finally
        {
          while (System.Runtime.InteropServices.Marshal.IsComObject(areas) && System.Runtime.InteropServices.Marshal.ReleaseComObject(areas) > 0) ;

          areas = null;
        }
      }
    }

    /// <summary>
    /// Populates row in Excel report for the specified tag table row.
    /// </summary>
    /// <param name="tableRow">The table row.</param>
    /// <param name="rowRange">The row range.</param>
    /// <param name="metadata">The script metadata.</param>
    /// <param name="accumulatedData">The accumulated data.</param>
    /// <exception cref="ArgumentNullException">
    /// Any of arguments is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Operation failed.
    /// </exception>
    private void PopulateReportRow(GridDataSet.TagRow tableRow, Excel.Range rowRange, BCSMetadata metadata, ref object[] accumulatedData)
    {
      if (tableRow == null) throw new ArgumentNullException("tableRow");
      if (rowRange == null) throw new ArgumentNullException("rowRange");
      if (metadata == null) throw new ArgumentNullException("metadata");

      try
      {
        IAutoCadAsset drawingObject;

        this.drawingObjectsByTableRow.TryGetValue(tableRow, out drawingObject);

        var args = new object[]
        {
          tableRow.Id,
          tableRow.StatusNumber,
          new object[] { tableRow.ObjectId, tableRow.Referenced },
          (drawingObject != null) ? this.GetDrawingObjectProperties(drawingObject) : null,
          accumulatedData,
        };

        object result;
        
        try
        {
          result = metadata.EvaluateScriptExpression("AMMGetReportTableRowValues", args);
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ReportRowValuesScriptFailed, e);
        }
        
        if (result != null)
        {
          var results = result as object[];
          // The script returns [cell values, accumulated data]. Position 1 replaces the
          // accumulated data for the next row.
          var resultValues = results[0] as object[];

          if (resultValues != null)
          {
            var resultValuesEnumerator = resultValues.GetEnumerator();

            // Cells are 1-based. Values beyond the row's cell count are dropped, and surplus cells
            // are left as the template has them.
            for (var i = 1; i <= rowRange.Cells.Count && resultValuesEnumerator.MoveNext(); i++)
            {
              rowRange.Cells[i, Type.Missing] = resultValuesEnumerator.Current;
            }
          }

          accumulatedData = results[1] as object[];
        }
      }
      catch (Exception e)
      {
        throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_PopulatingOfReportRowFailed, e);
      }
    }

    /// <summary>
    /// Statuses to string.
    /// </summary>
    /// <param name="status">The status.</param>
    /// <returns>
    /// String representation of the specified tag status.
    /// </returns>
    private static string TagStatusToString(TagSyncTagStatus status)
    {
      switch (status)
      {
        case TagSyncTagStatus.NotDefined: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_NotDefined;
        case TagSyncTagStatus.Ok: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_Ok;
        case TagSyncTagStatus.CoercedReference: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_CoercedReference;
        case TagSyncTagStatus.NotLinked: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_NotLinked;
        case TagSyncTagStatus.OnlyInDocument: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_OnlyInDocument;
        case TagSyncTagStatus.OnlyInVault: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_OnlyInVault;
        case TagSyncTagStatus.NotAssigned: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_NotAssigned;
        case TagSyncTagStatus.MismatchFound: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_MismatchFound;
        case TagSyncTagStatus.MismatchReferenced: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_MismatchReferenced;
        case TagSyncTagStatus.DuplicatesInVault: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_DuplicatesInVault;
        // Any value not listed, Error included, shows the error text.
        case TagSyncTagStatus.DuplicatesInDrawing: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_DuplicatesInFile;
        case TagSyncTagStatus.Duplicates: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_Duplicates;
        case TagSyncTagStatus.Error:
        default: return Resources.AssetManagement_UI_AutoCadTagSync.TagStatus_Error;
      }
    }

    /// <summary>
    /// Gets the objects by tag ids.
    /// </summary>
    /// <param name="tagIds">The tag ids.</param>
    /// <param name="propertyDefinitions">The needed property definition collection.</param>
    /// <returns>
    /// Read only collection of filtered by tag id documents.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="tagIds"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="AssetManagementException">
    /// Operation failed.
    /// </exception>
    private BCReadOnlyCollection<BCDocument> GetObjectsByTagIds(IEnumerable<string> tagIds, BCCollectionBase<BCPropertyDef> propertyDefinitions)
    {
      if (tagIds == null) throw new ArgumentNullException("tagIds");

      using (var searchQuery = this.core.Repository.NewSearchQuery())
      {
        searchQuery.ShowOutOfScopeDocs = true;

        if (this.settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(this.settings.tagSet.documentType))
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);

        searchQuery.DocumentTypeFilters.Add(this.core.TagDocumentType);

        if (this.settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(this.settings.tagSet.idProperty))
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_TagIdPropertyIsNotSelected);

        using (var tagIdPropertyDef = FenveTor.AssetManagement.Models.Utilities.GetPropertyDefByName(this.settings.tagSet.idProperty, this.core.Repository.Environment))
        {
          if (tagIdPropertyDef == null)
            throw new AssetManagementException(String.Format(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotGetTagIdPropertyDefinition, (string)this.settings.tagSet.idProperty));

          // One equality filter per tag id, combined with OR. For ids {"P-1", "P-2"} a document
          // matches either one.
          searchQuery.LogicalOR = true;
          
          foreach (var tagId in tagIds)
          {
            var propertyFilter = searchQuery.NewPropertyFilter();

            propertyFilter.Property = tagIdPropertyDef;
            propertyFilter.Operator = OperatorKind.cfEqual;
            propertyFilter.Value = tagId;
          }

          return this.core.Repository.ExecuteQuery(searchQuery, propertyDefinitions);
        }
      }
    }

    /// <summary>
    /// Gets the objects by object names.
    /// </summary>
    /// <param name="objectIds">The object names.</param>
    /// <param name="propertyDefinitions">The needed property definition collection.</param>
    /// <returns>
    /// Read only collection of filtered by name documents.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// <paramref name="objectIds"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    private BCReadOnlyCollection<BCDocument> GetObjectsByNames(IEnumerable<string> objectIds, BCCollectionBase<BCPropertyDef> propertyDefinitions)
    {
      if (objectIds == null) throw new ArgumentNullException("tagIds");

      using (var searchQuery = this.core.Repository.NewSearchQuery())
      {
        searchQuery.ShowOutOfScopeDocs = true;
        searchQuery.DocumentTypeFilters.Add(this.core.TagDocumentType);

        BCPropertyDef propertyDefinition;

        // Matches on the document Name property, which CreateNewObjects fills from the created
        // documents' names.
        using (propertyDefinition = FenveTor.AssetManagement.Models.Utilities.GetPropertyDefByName((MeridianPropertyId)Names.Propeties.Name.FullName, this.core.Repository.Environment))
        {
          if (propertyDefinition == null)
            throw new AssetManagementException(String.Format(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotGetObjectIdPropertyDefinition, Names.Propeties.Name.FullName));

          searchQuery.LogicalOR = true;

          foreach (var tagId in objectIds)
          {
            var propertyFilter = searchQuery.NewPropertyFilter();

            propertyFilter.Property = propertyDefinition;
            propertyFilter.Operator = OperatorKind.cfEqual;
            propertyFilter.Value = tagId;
          }

          return this.core.Repository.ExecuteQuery(searchQuery, propertyDefinitions);
        }
      }
    }

    #endregion

    #region Fields and enums

    /// <summary>
    /// Supported file types.
    /// </summary>
    private static readonly List<string> supportedFileExtensions = new List<string> { ".dwg", ".dgn" };

    /// <summary>
    /// Enumerator of tag set states.
    /// </summary>
    private enum TagSetState
    {
      Nothing,
      /// <summary>
      /// A set consist of one member.
      /// </summary>
      Single,
      /// <summary>
      /// A set consist of more than one member.
      /// </summary>
      Multy,
    }

    /// <summary>
    /// Enumerator of tag statuses.
    /// </summary>
    private enum TagSyncTagStatus : byte
    {
      /// <summary>
      /// Tag status is not defined.
      /// </summary>
      NotDefined = 0,
      /// <summary>
      /// Tag is properly referenced in drawing.
      /// </summary>
      Ok = 1,
      /// <summary>
      /// Tag is applicable for link.
      /// </summary>
      NotLinked = 2,
      /// <summary>
      /// Tag exists only in drawing.
      /// </summary>
      OnlyInDocument = 3,
      /// <summary>
      /// Tag mismatch found.
      /// </summary>
      MismatchFound = 4,
      /// <summary>
      /// Tag mismatch is properly referenced.
      /// </summary>
      MismatchReferenced = 5,
      /// <summary>
      /// Tag reference is made by other document.
      /// </summary>
      CoercedReference = 6,
      /// <summary>
      /// Tag exists only in vault.
      /// </summary>
      OnlyInVault = 7,
      /// <summary>
      /// Tag is not assigned.
      /// </summary>
      NotAssigned = 8,
      /// <summary>
      /// Found more than one vault objects with the same tag id.
      /// </summary>
      DuplicatesInVault = 9,
      /// <summary>
      /// Found more than one drawing objects with the same tag id.
      /// </summary>
      DuplicatesInDrawing = 10,
      /// <summary>
      /// Found more than one vault objects and more than one drawing objects with the same tag id.
      /// </summary>
      Duplicates = 11,
      /// <summary>
      /// Error value.
      /// </summary>
      Error = 254,
    }

    /// <summary>
    /// Enumerator of object propeties.
    /// </summary>
    private enum AutoProperties
    {
      /// <summary>
      /// Object id.
      /// </summary>
      ObjectId,
      /// <summary>
      ///  Internal document type name.
      /// </summary>
      ClassId,
      /// <summary>
      /// Internal document name.
      /// </summary>
      InternalName,
      /// <summary>
      /// Diasplay name.
      /// </summary>
      DisplayName,
    }

    #endregion

    #region Core

    /// <summary>
    /// Represents an AutoCadTagSyncPresenter core.
    /// </summary>
    private class Core : IDisposable
    {
      private IWin32Window m_ownerWin;

      /// <summary>
      /// The source document id.
      /// </summary>
      private readonly string sourceDocumentId;
      /// <summary>
      /// The document id.
      /// </summary>
      private readonly string documentId;
      private readonly EnvironmentSet settings;
      #region Construction/Disposal

      /// <summary>
      /// Initializes a new instance of the <see cref="Core" /> class.
      /// </summary>
      /// <param name="document">The document.</param>
      /// <param name="settings">The settings.</param>
      /// <exception cref="AssetManagementException">Instance cannot be created.</exception>
      public Core(BCDocument document, EnvironmentSet settings)
      {
        try
        {
          if (document == null) throw new ArgumentNullException("document");
          if (!IsDocumentTypeSupported(document))
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_UnsupportedFileType);

          this.settings = settings;
          this.sourceDocumentId = document.ID;
          
          // When a placeholder document type is configured, links are managed on the placeholder
          // document. SourceDocument stays the drawing itself and is the one given to the script
          // metadata.
          if (string.IsNullOrEmpty(FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentTypeName(this.settings)))
          {
            this.documentId = document.ID;
          }
          else
          {
            var refPlaceholderDocument = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholder(document);

            if (refPlaceholderDocument == null)
              throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotFindRefPlaceholder);

            this.documentId = refPlaceholderDocument.ID;
            refPlaceholderDocument.Dispose();
          }
          
          // All work is done on a clone of the document's repository, so Commit and Rollback below
          // act on that clone only.
          this.Repository = document.Repository.Clone();
          this.Reload();
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenterCore_ErrorMessage_CannotCreateObject, e);
        }
      }

      #endregion

      #region Properties

      /// <summary>
      /// Gets the repository.
      /// </summary>
      public BCRepository Repository { get; private set; }
      /// <summary>
      /// Gets the services.
      /// </summary>
      public BCServiceProvider Services { get; private set; }
      /// <summary>
      /// Gets the metadata.
      /// </summary>
      public BCSMetadata Metadata { get; private set; }
      /// <summary>
      /// Gets the source document.
      /// </summary>
      public BCDocument SourceDocument { get; private set; }
      /// <summary>
      /// Gets the document.
      /// </summary>
      public BCDocument Document { get; private set; }
      /// <summary>
      /// Gets the tag document type.
      /// </summary>
      public BCDocumentType TagDocumentType { get; private set; }
      /// <summary>
      /// Gets the doc ref type.
      /// </summary>
      public BCDocRefType DocRefType { get; private set; }
      /// <summary>
      /// Gets the property collection.
      /// </summary>
      public PropertyCollectionForAutoCadSynchronizerSearch PropertyCollection { get; private set; }
      /// <summary>
      /// Gets the doc ref manager.
      /// </summary>
      public DocumentLinkManager DocumentLinkManager { get; private set; }

      private bool Disposed { get; set; }

      #endregion

      #region Methods

      public void SetOwnerWindow(IWin32Window ownerWin)
      {
        // Only the first owner window is kept for later reloads. The current link manager always
        // gets the latest one.
        if (m_ownerWin == null)
        {
          m_ownerWin = ownerWin;
        }

        var linkManager = this.DocumentLinkManager;

        if (linkManager != null)
        {
          linkManager.SetOwnerWin(ownerWin);
        }
      }

      /// <summary>
      /// Commits the repository.
      /// </summary>
      /// <exception cref="AssetManagementException">Operation failed.</exception>
      public void Commit()
      {
        try
        {
          // Every repository-bound object is released before the commit and rebuilt by Reload. Any
          // reference taken from Document, Metadata, DocumentLinkManager and the others before a
          // commit is disposed afterwards.
          if (this.Metadata != null && !this.Metadata.IsDisposed)
          {
            this.Metadata.Dispose();
          }

          if (this.Services != null && !this.Services.IsDisposed)
          {
            this.Services.Dispose();
          }

          if (this.SourceDocument != null && !this.SourceDocument.IsDisposed)
          {
            this.SourceDocument.Dispose();
          }

          if (this.Document != null && !this.Document.IsDisposed)
          {
            this.Document.Dispose();
          }

          if (this.DocRefType != null && !this.DocRefType.IsDisposed)
          {
            this.DocRefType.Dispose();
          }

          if (this.TagDocumentType != null && !this.TagDocumentType.IsDisposed)
          {
            this.TagDocumentType.Dispose();
          }

          if (this.PropertyCollection != null)
          {
            ((IDisposable)this.PropertyCollection).Dispose();
          }

          if (this.DocumentLinkManager != null)
          {
            ((IDisposable)this.DocumentLinkManager).Dispose();
          }

          this.Repository.Commit();

          // Callers must read core properties again after each Commit, since Reload replaces them.
          this.Reload();
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenterCore_ErrorMessage_CommitFailed, e);
        }
      }

      /// <summary>
      /// Rollbacks the repository.
      /// </summary>
      public void Rollback()
      {
        this.Repository.Rollback();
      }

      /// <summary>
      /// Releases unmanaged and - optionally - managed resources.
      /// </summary>
      /// <param name="disposing">True to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
      private void Dispose(bool disposing)
      {
        if (!this.Disposed)
        {
          if (disposing)
          {
            if (this.Repository != null && !this.Repository.IsDisposed)
            {
              try
              {
                // Pending changes are committed on disposal. A failed commit is ignored so the
                // objects below are still released.
                this.Repository.Commit();
              }
              catch
              {
              }

              if (this.Metadata != null && !this.Metadata.IsDisposed)
              {
                this.Metadata.Dispose();
              }

              if (this.Services != null && !this.Services.IsDisposed)
              {
                this.Services.Dispose();
              }

              if (this.DocumentLinkManager != null)
              {
                ((IDisposable)this.DocumentLinkManager).Dispose();
              }

              if (this.PropertyCollection != null)
              {
                ((IDisposable)this.PropertyCollection).Dispose();
              }

              if (this.TagDocumentType != null && !this.TagDocumentType.IsDisposed)
              {
                this.TagDocumentType.Dispose();
              }

              if (this.DocRefType != null && !this.DocRefType.IsDisposed)
              {
                this.DocRefType.Dispose();
              }

              if (this.Document != null && !this.Document.IsDisposed)
              {
                this.Document.Dispose();
              }

              if (this.SourceDocument != null && !this.SourceDocument.IsDisposed)
              {
                this.SourceDocument.Dispose();
              }
              
              // The repository goes last because the objects released above were obtained from it.
              this.Repository.Dispose();
            }
          }

          this.Disposed = true;
        }
      }

      /// <summary>
      /// Reloads document data.
      /// </summary>
      /// <exception cref="AssetManagementException">Reload failed.</exception>
      private void Reload()
      {
        try
        {
          if (this.SourceDocument != null && !this.SourceDocument.IsDisposed)
          {
            this.SourceDocument.Dispose();
          }

          // Each object is disposed before it is replaced, so repeated reloads do not accumulate
          // handles.
          this.SourceDocument = this.Repository.GetFSObject(this.sourceDocumentId) as BCDocument;

          if (this.SourceDocument == null)
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_DocumentIsNotFound);

          if (this.Document != null && !this.Document.IsDisposed)
          {
            this.Document.Dispose();
          }

          this.Document = this.Repository.GetFSObject(this.documentId) as BCDocument;

          if (this.Document == null)
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_DocumentIsNotFound);
          
          if (this.DocRefType != null && !this.DocRefType.IsDisposed)
          {
            this.DocRefType.Dispose();
          }

          this.DocRefType = FenveTor.AssetManagement.Models.Utilities.GetTagReferenceType(this.settings, this.Repository.Environment);

          if (this.DocRefType == null)
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_ReferenceTypeDoesNotSelected);

          if (this.TagDocumentType != null && !this.TagDocumentType.IsDisposed)
          {
            this.TagDocumentType.Dispose();
          }

          this.TagDocumentType = FenveTor.AssetManagement.Models.Utilities.GetTagDocumentType(this.settings, this.Repository.Environment);

          if (this.TagDocumentType == null)
            throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenter_ErrorMessage_CannotGetObjectDocumentType);

          if (this.PropertyCollection != null)
          {
            ((IDisposable)this.PropertyCollection).Dispose();
          }

          this.PropertyCollection = new PropertyCollectionForAutoCadSynchronizerSearch(this.Repository.Environment, this.settings);

          if (this.DocumentLinkManager != null)
          {
            ((IDisposable)this.DocumentLinkManager).Dispose();
          }

          // The link manager is recreated on every reload. It gets the first owner window kept in
          // m_ownerWin, which is why that value is stored.
          this.DocumentLinkManager = new DocumentLinkManager(this.Repository, this.Document, this.DocRefType, null, m_ownerWin);

          if (this.Metadata != null && !this.Metadata.IsDisposed)
          {
            this.Metadata.Dispose();
          }

          if (this.Services != null && !this.Services.IsDisposed)
          {
            this.Services.Dispose();
          }

          this.Services = new BCServiceProvider(this.Repository);
          this.Metadata = new BCSMetadata(this.Services, this.SourceDocument);
        }
        catch (Exception e)
        {
          throw new AssetManagementException(Resources.AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncPresenterCore_ErrorMessage_ReloadFailed, e);
        }
      }

      void IDisposable.Dispose()
      {
        this.Dispose(true);
        GC.SuppressFinalize(this);
      }

      #endregion
      
      #region Methods

      /// <summary>
      /// Determines whether the specified document type is supported.
      /// </summary>
      /// <param name="document">The document.</param>
      /// <returns>
      /// Value indicating weather or not the specified document type is supported.
      /// </returns>
      public static bool IsDocumentTypeSupported(BCDocument document)
      {
        // The extension is taken from the display name and lowercased, so "Plan.DWG" matches
        // ".dwg". A name without an extension is not supported.
        return supportedFileExtensions.Contains(Path.GetExtension(document.DisplayName).ToLowerInvariant());
      }

      #endregion
    }

    #endregion
  }
}
