using System;
using System.IO;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Diagnostics;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Windows.Forms;
using System.Linq;
using FenveTor.EnterpriseService.Client;
using FenveTor.EnterpriseService.Contracts.DataContracts.MasterManagement;
using FenveTor.EnterpriseService.Contracts.DataContracts.Metadata;
using FenveTor.EnterpriseService.Contracts.DataContracts.Notifications;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMUI;
using FenveTor.Publisher.MeridianUI.DialogForms;
using FenveTor.Publisher.MeridianUI.Forms;
using FenveTor.Publisher.MeridianUI.Integration;
using FenveTor.Publisher.MeridianUI.MasterManagement;
using FenveTor.Publisher.MeridianUI.Properties;
using BCESMetadata = FenveTor.EnterpriseService.Contracts.DataContracts.Metadata;
using BCESNotification = FenveTor.EnterpriseService.Contracts.DataContracts.Notifications;
using BCESMasterMgt = FenveTor.EnterpriseService.Contracts.DataContracts.MasterManagement;
using _PublisherMeridianAPI = FenveTor.Publisher.MeridianAPI;

namespace FenveTor.Publisher.MeridianUI
{
  #region Queue

  /// <summary>
  /// The GUID and ProgId are the COM identity that scripts create this object by, so changing
  /// either breaks existing scripts.
  /// </summary>
  [Guid("5171a067-8b80-44f5-b303-45310e46969d")]
  [ProgId("BCPublisher.MeridianQueue")]
  [ClassInterface(ClassInterfaceType.AutoDispatch)]
  [ComVisible(true)]
  public class Queue : BCScriptCallableObject
  {
    /// <summary>
    /// Key for saving and loading the open batch. All batch methods of this class must use the same
    /// key.
    /// </summary>
    private const string BatchDataName = "BCPublisher.BatchMeridianQueue";

    #region Fields

    /// <summary>
    /// Set only by BeginBatch. While it is null, the methods fall back to the batch saved under
    /// BatchDataName.
    /// </summary>
    private Batch _localBatch;

    #endregion

    #region Public Methods

    /// <summary>
    /// Registers the document in the publishing queue.
    /// </summary>
    /// <param name="vaultId">The vault id where the document is located.</param>
    /// <param name="jobName">The <see cref="T:PublishingRoute" /> XML.</param>
    /// <param name="documentIdOrPath">The document global id or full path.</param>
    /// <param name="revisionId">The revision of the document.</param>
    /// <param name="publishOptions">The publish options.</param>
    /// <param name="renderOptions">The render options.</param>
    /// <param name="userName">The name of the user executing the queue item. Note that if the user does not have permission to execute the publish
    /// operation on the document, but the Enterprise Service is configured to allow impersonation (ALLOWIMPERSONATION registry entry set to 1) and
    /// the user has permission to impersonate (the HKLM\SOFTWARE\FenveTor\ECM\Roles\Impersonation\RolesAndUsers registry key must exist and have
    /// at least one Value entry with the user name as Data), then the Enterprise Service will attempt to impersonate the provided <paramref name="userName" />
    /// value, assuming it has permission to execute the publish operation on the document.</param>
    /// <param name="preventDuplicate">if set to <strong>true</strong> the system checks if there is another item for the same <paramref name="documentIdOrPath" />
    /// and <paramref name="jobName" />; if so, that item is updated instead of inserting a new one.</param>
    /// <param name="feedbackProperty">The name of the property of the <paramref name="documentIdOrPath" /> that will be updated each time the publishing
    /// of the document generates output files, containing the list of output files.</param>
    /// <param name="customColumns">A two-dimensional array of values, where the first column contains the column names and the second column contains the values.
    /// Any columns defined by the xml schema of the queue are ignored.</param>
    /// <returns>Returns an array of queue item Ids for each queue item inserted.</returns>
    public object[] RegisterDocument(string vaultId, string jobName, string documentIdOrPath, string revisionId = null, string publishOptions = null, string renderOptions = null,
      string userName = null, bool? preventDuplicate = null, string feedbackProperty = null, object customColumns = null)
    {
      // An empty string is rejected the same way as null.
      if (string.IsNullOrEmpty(jobName))
      {
        throw new ArgumentNullException("jobName");
      }
      if (string.IsNullOrEmpty(documentIdOrPath))
      {
        throw new ArgumentNullException("documentIdOrPath");
      }

      // Stays empty when the document is only added to an open batch that does not commit in this
      // call.
      object[] rval = new object[0];
      using (BCRepository repository = GetMeridianTransaction(vaultId))
      {
        BCServiceProvider services = Services ?? new BCServiceProvider(repository);
        Dictionary<string, object> customColumnsValues = null;
        // customColumns is an array of rows, and each row is an array holding a column name
        // followed by a value. Bounds are read from each array, so arrays that do not start at
        // zero also work. Rows that are not arrays, have an empty name or have no value are
        // skipped. A repeated name keeps the last value. For example, rows ("Col","a") and
        // ("Col","b") give Col = "b".
        Array customColumnsArray = customColumns as Array;
        if (customColumnsArray != null)
        {
          customColumnsValues = new Dictionary<string, object>();
          int lowerBound = customColumnsArray.GetLowerBound(0);
          int upperBound = customColumnsArray.GetUpperBound(0);

          for (int i = lowerBound; i <= upperBound; i++)
          {
            Array cols = customColumnsArray.GetValue(i) as Array;
            if (cols != null)
            {
              int lb = cols.GetLowerBound(0);
              string colName = Convert.ToString(cols.GetValue(lb));
              if (!string.IsNullOrEmpty(colName) && cols.GetUpperBound(0) > lb)
              {
                object colValue = cols.GetValue(lb + 1);
                customColumnsValues[colName] = colValue;
              }
            }
          }
        }
        using (services)
        {
          using (BCSMetadata md = new BCSMetadata(services))
          {
            Settings settings = Settings.Load(md);

            // A batch only exists after BeginBatch, either in this object or saved under
            // BatchDataName. Without one, the document is submitted at once further down.
            Batch batch = _localBatch ?? Batch.Load(services, BatchDataName, false);
            bool newBatch = batch == null;

            if (newBatch)
            {
              batch = new Batch(BatchDataName);
            }

            PublishingRoute publishingRoute = PublishingRoute.Parse(jobName);
            // An open batch holds one job only. If this route's JobId differs from the open
            // batch's JobId, the pending documents are committed first. Their queue item ids are
            // not returned by this call. A new empty batch with the same CommitSize is then opened
            // for this document.
            if (!newBatch && !string.IsNullOrEmpty(batch.JobId) && !batch.JobId.Equals(publishingRoute.JobId, StringComparison.Ordinal))
            {
              if (batch.Documents.Count > 0)
              {
                try
                {
                  CommitBatch(vaultId);
                }
                finally
                {
                  BeginBatch(vaultId, batch.CommitSize);
                  // BeginBatch replaced the saved batch, so the batch is loaded again instead of
                  // adding to the one that was just committed.
                  batch = _localBatch ?? Batch.Load(services, BatchDataName, false);
                }
              }
            }

            // These batch-wide values are overwritten by every call, so the values from the last
            // document registered apply to the whole batch when it is committed.
            batch.JobId = publishingRoute.JobId;
            batch.VaultDataStoreName = repository.DataStoreName;
            batch.VaultAddress = Utils.GetCorrectMachineName(repository.AMServer.Address);
            batch.PreventDuplicate = preventDuplicate;
            batch.FeedbackProperty = feedbackProperty;
            batch.UserName = Utils.GetRequestUserName(settings, userName);
            BatchDocument badoc = Utils.CreateBatchDocument(repository, md, documentIdOrPath, revisionId,
              publishOptions, renderOptions, customColumnsValues, false, true, publishingRoute.TargetId);
            batch.Documents.Add(badoc);
            // With an open batch, the document is only saved and nothing is returned until the
            // commit size is reached. For example, with CommitSize 3 the first two calls return an
            // empty array and the third returns the ids of all three items. A CommitSize of zero
            // or less never commits here.
            if (!newBatch)
            {
              batch.Save(services);
              if (batch.CommitSize > 0 && batch.Documents.Count >= batch.CommitSize)
              {
                try
                {
                  rval = CommitBatch(vaultId);
                }
                finally
                {
                  // This runs in finally, so the batch is reset to an empty one with the same
                  // CommitSize even when the commit throws. The documents collected so far are
                  // dropped.
                  BeginBatch(vaultId, batch.CommitSize);
                }
              }
            }
            else
            {
              // When no batch is open, the document goes out at once as a single-item batch and
              // its queue item ids are returned.
              rval = Utils.SubmitBatch(services, batch).Select(qi => (object)qi.Id).ToArray();
            }
          }
        }
      }
      return rval;
    }

    /// <summary>
    /// Begins a batch.
    /// </summary>
    /// <param name="vaultId">The vault id where the document is located; null or empty indicates current transactional vault.</param>
    /// <param name="commitSize">If greater than zero, calling <see cref="RegisterDocument" /> for a number of times equal to the size of this batch
    /// will automatically commit the queue items and reset the batch. If less than or equal to zero, it will not commit automatically and
    /// will expect the <see cref="CommitBatch" /> method to be called by the client.</param>
    public void BeginBatch(string vaultId = null, int commitSize = 0)
    {
      using (BCRepository repository = GetMeridianTransaction(vaultId))
      {
        BCServiceProvider services = Services ?? new BCServiceProvider(repository);
        using (services)
        {
          // Replaces any open batch, and documents it held are dropped. The batch is saved under
          // BatchDataName so the other methods can load it when _localBatch is null.
          _localBatch = new Batch(BatchDataName);
          _localBatch.CommitSize = commitSize;
          _localBatch.Save(services);
        }
      }
    }

    /// <summary>
    /// Commits the current batch to the publishing queue.
    /// </summary>
    /// <param name="vaultId">The vault id where the document is located.</param>
    /// <returns>Returns an array of queue item Ids for each queue item inserted.</returns>
    public object[] CommitBatch(string vaultId = null)
    {
      object[] rval = new object[0];
      using (BCRepository repository = GetMeridianTransaction(vaultId))
      {
        BCServiceProvider services = Services ?? new BCServiceProvider(repository);
        using (services)
        {
          // Submitting does not empty the batch. Callers in this class follow a commit with
          // BeginBatch. With no open batch the result is an empty array.
          Batch batch = _localBatch ?? Batch.Load(services, BatchDataName, false);
          if (batch != null)
          {
            rval = Utils.SubmitBatch(services, batch).Select(qi => (object)qi.Id).ToArray();
          }
        }
      }
      return rval;
    }

    /// <summary>
    /// Rolls back an open batch.
    /// </summary>
    /// <param name="vaultId">The vault id where the document is located.</param>
    public void RollbackBatch(string vaultId = null)
    {
      using (BCRepository repository = GetMeridianTransaction(vaultId))
      {
        BCServiceProvider services = Services ?? new BCServiceProvider(repository);
        using (services)
        {
          Batch batch = _localBatch ?? Batch.Load(services, BatchDataName, false);
          // With no open batch there is nothing to roll back.
          if (batch == null)
          {
            return;
          }
          batch.Reset(services);
        }
      }
    }
     
    #endregion    

    /// <summary>
    /// Gets a new <see cref="BCRepository" /> object to work with. 
    /// </summary>
    /// <param name="vaultId">The vault id where the document is located, null by default.</param>
    /// <returns>Returns a new <see cref="BCRepository" /> object.</returns>
    private BCRepository GetMeridianTransaction(string vaultId)
    {
      // A null or empty vaultId means the repository the script is running in.
      if (string.IsNullOrEmpty(vaultId))
      {
        return Repository;
      }
      string meridianServerName = null;
      string vaultDataStoreName = null;
      // vaultId has the form "server\store". For example, "SRV01\Vault" gives server SRV01 and
      // store Vault. A single part gives only the store name with no server. Parts after the
      // second are ignored.
      string[] vaultIdParts = vaultId.Split(new[] { "\\" }, StringSplitOptions.RemoveEmptyEntries);
      if (vaultIdParts.Length == 1)
      {
        // this out of safety, since it is very unlikely that this is a situation observed in real life
        vaultDataStoreName = vaultIdParts[0];
      }
      else if (vaultIdParts.Length >= 2)
      {
        meridianServerName = vaultIdParts[0];
        vaultDataStoreName = vaultIdParts[1];
      }
      return new BCRepository(vaultDataStoreName, meridianServerName);
    }
  }

  #endregion Queue

  #region DocPackagesExt

  [Guid("4853C3B7-66E1-4B08-8E12-7EFB3241AD82")]
  [ProgId("BCPublisher.MeridianUI.DocPackagesExt")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComVisible(true)]
  public class DocPackagesExt : MeridianExtension
  {
    public DocPackagesExt() : base(new DocPackagesExtComposer()) { }
  }

  [ComVisible(false)]
  public class DocPackagesExtComposer : BCExtension
  {
    /// <summary>
    /// Batch argument key that keeps the chosen package for the rest of a multi-document operation,
    /// so the package dialog appears only once.
    /// </summary>
    private const string BatchArgument_PackageID = "__$$ExportPackageId";

    #region Fields

    IContainer components;

    #endregion

    #region Constructor and Finalizer

    public DocPackagesExtComposer()
    {
      InitializeComponent();

      BCExtensionCommand cmd = new BCExtensionCommand(PublisherMeridianUIResources.AddToPackageCommand_Caption);
      cmd.Execute += AddToPackageCmd_Execute;
      Commands.Add(cmd);
    }

    #endregion

    #region Properties

    public override List<BCExtensionPageControl> Pages
    {
      get
      {
        return new List<BCExtensionPageControl>
        {
          new DocPackagesPage(),
          new DocImportPackagesPage()
        };
      }
    }
    #endregion

    #region Methods

    #region Command Events

    private void AddToPackageCmd_Execute(object sender, CommandEventArgs e)
    {
      BCSBatchOperation batchOperation = ExtensionHost.BatchOperation;
      // -1 means no package has been chosen yet, and any negative value opens the dialog.
      int packageId = -1;

      if (batchOperation != null)
      {
        object batchArgument = batchOperation.Arguments[BatchArgument_PackageID];
        // Only an int stored by an earlier document of the same batch is accepted.
        if (batchArgument is int)
        {
          packageId = (int) batchArgument;
        }
      }

      if (packageId < 0)
      {
        // CurrentObject is cast to BCDocument. Registration attaches this command only to document
        // types and the document class.
        using (dlgSelectPackage dlg = new dlgSelectPackage(ExtensionHost.Repository,
          ((BCDocument) ExtensionHost.CurrentObject).ProjectScopeID, false))
        {
          if (dlg.ShowDialog(ExtensionHost) == DialogResult.OK)
          {
            packageId = dlg.PackageID;
            // Only multi-document batches need the choice remembered for the next documents.
            if (batchOperation != null && batchOperation.BatchSize > 1)
            {
              batchOperation.Arguments[BatchArgument_PackageID] = packageId;
            }
          }
          else
          {
            // Cancelling stops the whole batch instead of showing the dialog again for each
            // remaining document.
            if (batchOperation != null && batchOperation.BatchSize > 1)
            {
              batchOperation.Abort();
            }
            return;
          }
        }
      }

      string serverAddress;
      string repositoryName;
      IRepositoryService repoService = Utils.RepositoryServiceHelper(ExtensionHost.Repository, 
        out serverAddress, out repositoryName);
      repoService.CollectionsService.AddDocumentToCollection(repositoryName,
        packageId, ((BCDocument) ExtensionHost.CurrentObject).GlobalID);
    }
    
    private void DocPackagesExtComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
    {
      e.ExtensionRef.TypeID = "AMDocument";
      AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.OK_SHORTCUT);
      // Every document type gets the command except the two excluded names. The same exclusions
      // must stay in ExtensionUnregister so removal matches registration.
      foreach (BCDocumentType docType in e.Environment.DocumentTypes)
      {
        if (!string.Equals(docType.Name, "_HybridPartDocument", StringComparison.OrdinalIgnoreCase) &&
          !string.Equals(docType.Name, "_EmergencyDocument_68A072001F47417984E4198BBC3F020B", StringComparison.OrdinalIgnoreCase))
        {
          AddExtensionToDocumentType(e.Environment, e.ExtensionRef, docType);
        }
      }
    }

    private void DocPackagesExtComposer_ExtensionUnregister(object sender, ExtensionRegisterEventArgs e)
    {
      RemoveExtensionFromClass(e.Environment, e.ExtensionRef, ObjectKind.OK_SHORTCUT);
      // Must exclude the same document types as ExtensionRegister.
      foreach (BCDocumentType docType in e.Environment.DocumentTypes)
      {
        if (!string.Equals(docType.Name, "_HybridPartDocument", StringComparison.OrdinalIgnoreCase) &&
          !string.Equals(docType.Name, "_EmergencyDocument_68A072001F47417984E4198BBC3F020B", StringComparison.OrdinalIgnoreCase))
        {
          RemoveExtensionFromDocumentType(e.Environment, e.ExtensionRef, docType);
        }
      }
    }

    #endregion

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      DisplayName = "BCPublisher.MeridianUI.DocPackagesExt";
      ExtensionRegister += DocPackagesExtComposer_ExtensionRegister;
      ExtensionUnregister += DocPackagesExtComposer_ExtensionUnregister;
    }

    #endregion
  }

  #endregion DocPackagesExt

  #region VaultPackagesExt

  [Guid("560CB48D-C9DF-4501-918F-CC86DE301C42")]
  [ProgId("BCPublisher.MeridianUI.VaultPackagesExt")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComVisible(true)]
  public class VaultPackagesExt : MeridianExtension
  {
    public VaultPackagesExt() : base(new VaultPackagesExtComposer()) { }
  }

  [ComVisible(false)]
  public class VaultPackagesExtComposer : BCExtension
  {
    #region Fields

    IContainer components;

    #endregion

    #region Constructor and Finalizer

    public VaultPackagesExtComposer()
    {
      InitializeComponent();
      
      BCExtensionCommand cmd = new BCExtensionCommand(PublisherMeridianUIResources.ShowExportPackagesCommand_Caption);
      cmd.Execute += ShowExportPackagesCmd_Execute;
      cmd.Load += PackagesCmd_Load;
      Commands.Add(cmd);

      cmd = new BCExtensionCommand(PublisherMeridianUIResources.ShowImportPackagesCommand_Caption);
      cmd.Execute += ShowImportPackagesCmd_Execute;
      cmd.Load += PackagesCmd_Load;
      Commands.Add(cmd);
    }
    #endregion

    #region Methods

    #region Command Events

    /// <summary>
    /// The package commands are shown only when the current object is the vault environment.
    /// </summary>
    private void PackagesCmd_Load(object sender, CommandEventArgs e)
    {
      ((BCExtensionCommand)sender).Visible = ExtensionHost.CurrentObject is BCEnvironment;
    }

    private void ShowExportPackagesCmd_Execute(object sender, CommandEventArgs e)
    {
      // Stays null if the failure happens before the URL is built, so the error message then shows
      // an empty URL.
      string showPackagesUrl = null;
      try
      {
        string serverAddress;
        string repositoryName;
        IRepositoryService repoService = Utils.RepositoryServiceHelper(ExtensionHost.Repository, 
          out serverAddress, out repositoryName);
        string enterpriseServiceWebRootURL = repoService.ConfigurationService.GetEnterpriseServiceWebRootURL(false);
        showPackagesUrl = string.Format("{0}?RN={1}&ViewCat=Package", enterpriseServiceWebRootURL, repositoryName);
        // Opens the URL with the shell's default handler, usually the web browser. Any failure is
        // shown to the user instead of being thrown.
        Process.Start(showPackagesUrl);
      }
      catch (Exception ex)
      {
        string msg = string.Format(PublisherMeridianUIResources.ShowPackagesFailed, 
          showPackagesUrl, ex.Message);
        MessageBox.Show(ExtensionHost, msg, DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }

    private void ShowImportPackagesCmd_Execute(object sender, CommandEventArgs e)
    {
      string showPackagesUrl = null;
      try
      {
        string serverAddress;
        string repositoryName;
        IRepositoryService repoService = Utils.RepositoryServiceHelper(ExtensionHost.Repository, 
          out serverAddress, out repositoryName);
        string enterpriseServiceWebRootURL = repoService.ConfigurationService.GetEnterpriseServiceWebRootURL(true);
        showPackagesUrl = string.Format("{0}?MOD=IMPORT&HOME=NO", enterpriseServiceWebRootURL);
        Process.Start(showPackagesUrl);
      }
      catch (Exception ex)
      {
        string msg = string.Format(PublisherMeridianUIResources.ShowPackagesFailed, showPackagesUrl, ex.Message);
        MessageBox.Show(ExtensionHost, msg, DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }

    private void VaultPackagesExtComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
    {
      // The vault packages extension is attached only to the AMMetaStore class, with template
      // object kind.
      e.ExtensionRef.TypeID = "AMMetaStore";
      AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.OK_TEMPLATE);
    }

    private void VaultPackagesExtComposer_ExtensionUnregister(object sender, ExtensionRegisterEventArgs e)
    {
      RemoveExtensionFromClass(e.Environment, e.ExtensionRef, ObjectKind.OK_TEMPLATE);
    }

    #endregion

    #endregion

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    private void InitializeComponent()
    {
      DisplayName = "BCPublisher.MeridianUI.VaultPackagesExt";
      ExtensionRegister += VaultPackagesExtComposer_ExtensionRegister;
      ExtensionUnregister += VaultPackagesExtComposer_ExtensionUnregister;
    }

    #endregion
  }

  #endregion VaultPackagesExt
}

namespace FenveTor.Publisher.MeridianUI.MasterManagement
{
  #region MasterManagementResult

  /// <summary>
  /// Result for a comm call
  /// </summary>
  internal class MasterManagementResult : _PublisherMeridianAPI._IResult
  {
    #region Inherited Interface

    /// <summary>
    /// Gets or sets the ID.
    /// </summary>
    /// <value>The ID.</value>
    public string ID { get; set; }

    /// <summary>Gets or sets the hr.</summary>
    /// <value>The hr.</value>
    public int hr { get; set; }

    /// <summary>
    /// Gets or sets the error description.
    /// </summary>
    /// <value>The error description.</value>
    public string ErrorDescription { get; set; }

    /// <summary>
    /// Gets or sets the error code.
    /// </summary>
    /// <value>The error code.</value>
    public string ErrorCode { get; set; }

    #endregion Inherited Interface
  }

  #endregion MasterManagementResult

  #region MasterManagementWnd

  /// <summary>
  /// Wraps the window handle passed in as an int by the COM caller, so it can own the progress
  /// dialog.
  /// </summary>
  internal class MasterManagementWnd : IWin32Window
  {
    #region Fields

    private IntPtr _hWnd;

    #endregion Fields

    #region Constructor

    public MasterManagementWnd(int hw)
    {
      _hWnd = new IntPtr(hw);
    }

    #endregion Constructor

    #region IWin32Window Members

    IntPtr IWin32Window.Handle
    {
      get { return _hWnd; }
    }

    #endregion IWin32Window Members
  }

  #endregion MasterManagementWnd

  #region MasterManagementQueue

  /// <summary>
  /// Master management queue
  /// </summary>
  [ProgId("BCPublisher.Meridian.MasterManagementQueue")]
  [ClassInterface(ClassInterfaceType.None)]
  [ComVisible(true)]
  [Guid("D3521A83-4613-4F08-994D-B743DFAFDCE7")]
  internal class MasterManagementQueue : _PublisherMeridianAPI._IMasterManagementQueue
  {
    #region Fields

    private ServiceHelper _services;
    private string _MeridianServerName;
    private string _MeridianDataStoreName;
    private IWin32Window _pw;

    #endregion

    #region Methods

    public MasterManagementQueue() { }

    internal MasterManagementQueue(object Repository, int ParentWindow, object Services)
    {
      InitInternal(Repository, ParentWindow, Services);
    }

    /// <summary>
    /// The repository path must have at least two parts, server and store. Fewer parts make the
    /// array indexing throw. The Enterprise Service address must be configured in Settings, or an
    /// InvalidOperationException is thrown.
    /// </summary>
    private void InitInternal(object Repository, int ParentWindow, object Services)
    {
      // divide Repository.Path by '\\' and get
      // _MeridianServerName & _MeridianDataStoreName
      var IAMDMslmRepo = (IAMDocumentRepository)Repository;
      string sRepo = IAMDMslmRepo.get_Path(false);
      string[] strArray = sRepo.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);

      _MeridianServerName = strArray[0];  // machine name where repository is
      _MeridianDataStoreName = strArray[1];  // our repository name

      Settings settings = Settings.Load(Utils.GetMetadata((DAMServiceProvider)Services));
      if (string.IsNullOrEmpty(settings.ServerAddress))
      {
        throw new InvalidOperationException(PublisherMeridianUIResources.InvalidOperation_EnterpriseServerAddressNotConfigured);
      }
      // Connects with the user and password kept in Settings, not the identity of the current
      // Windows user.
      _services = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword);
      _pw = new MasterManagementWnd(ParentWindow);
    }

    #endregion

    #region Inherited interface

    /// <summary>
    /// Initializes the specified repository.
    /// </summary>
    /// <param name="Repository">The repository.</param>
    /// <param name="ParentWindow">The parent window.</param>
    /// <param name="Services">The services.</param>
    void _PublisherMeridianAPI._IMasterManagementQueue.Init(object Repository, int ParentWindow, object Services)
    {
      // The COM arguments are wrapped for tracing only while initialisation runs, and the tracer
      // is disposed afterwards.
      using (ComTracer tracer = new ComTracer())
      {
        var _IAMDMslmRepo = (IAMDocumentRepository)ComInterceptor.GetWrapper(Repository, typeof(IAMDocumentRepository), tracer, true);
        var _AMDSrvProv = (DAMServiceProvider)ComInterceptor.GetWrapper(Services, typeof(DAMServiceProvider), tracer, true);

        InitInternal(_IAMDMslmRepo, ParentWindow, _AMDSrvProv);
      }
    }

    /// <summary>
    /// Imports the HDM Masters and creates ACE XREFs links
    /// </summary>
    /// <param name="ProjectID">Source project</param>
    /// <param name="ProjectPath">Source project path</param>
    /// <param name="ProjectTypeName">Source root folder path</param>
    /// <param name="ProjectTypeDisplayName"></param>
    /// <returns>Buld action result </returns>
    _PublisherMeridianAPI._IResult[] _PublisherMeridianAPI._IMasterManagementQueue.ImportMasters(string ProjectID,
      string ProjectPath, string ProjectTypeName, string ProjectTypeDisplayName)
    {
      return null;
    }

    /// <summary>
    /// Downloads file for HDM Masters
    /// </summary>
    /// <param name="DocIDs">Documents IDs</param>
    /// <param name="RequestOwnership">Request Ownership</param>
    /// <returns>Buld action result </returns>
    _PublisherMeridianAPI._IResult[] _PublisherMeridianAPI._IMasterManagementQueue.DownloadMasters(string[] DocIDs,
      bool RequestOwnership)
    {
      return null;
    }

    /// <summary>
    /// Uploads file for HDM Masters.
    /// </summary>
    /// <param name="DocIDs">Documents IDs</param>
    /// <param name="ReleaseOwnership">Release Ownership</param>
    /// <returns>Buld action result </returns>
    _PublisherMeridianAPI._IResult[] _PublisherMeridianAPI._IMasterManagementQueue.UploadMasters(string[] DocIDs,
      bool ReleaseOwnership)
    {
      return null;
    }

    /// <summary>
    /// Deletes Masters
    /// </summary>
    /// <param name="DocIDs">Documents IDs</param>
    /// <returns>Buld action result </returns>
    _PublisherMeridianAPI._IResult[] _PublisherMeridianAPI._IMasterManagementQueue.DeleteMasterDocuments(string[] DocIDs)
    {
      return null;
    }

    /// <summary>
    /// Builds one result per document in the batch. When a job was queued, it waits on a modal
    /// progress form and then replaces each result with the state from the work item log.
    /// </summary>
    private _PublisherMeridianAPI._IResult[] GetTaskResult(DocumentBatchRequestResult batch)
    {
      var resultLog = new List<MasterManagementResult>();
      WorkItemStatistics workItemStatistics = null;
      if (batch.JobQueuedResponse != null && !string.IsNullOrEmpty(batch.JobQueuedResponse.ExecutionID))
      {
        // Only a queued job with an execution id gets a progress form and logs. Otherwise the
        // batch's own document results are returned unchanged.
        ProgressForm pf = new ProgressForm(_services, batch.JobQueuedResponse.ExecutionID);
        pf.ShowDialog(_pw);
        workItemStatistics =_services.ConfigurationService.GetWorkItemLogs(batch.JobQueuedResponse.ExecutionID);
      }

      // Create the results for API calling client application
      foreach (DocumentResult documentResult in batch.Documents)
      {
        // 0x80004005 is the COM E_FAIL HRESULT. A successful document has hr 0 and an empty
        // ErrorCode.
        MasterManagementResult itemResult = new MasterManagementResult
        {
          ID = documentResult.GlobalID,
          ErrorCode = documentResult.Failed ? "Failed" : string.Empty,
          ErrorDescription = documentResult.ErrorDescription,
          hr = documentResult.Failed ? unchecked((int)0x80004005) : 0
        };
        
        if (workItemStatistics != null)
        {
          // Log items are matched to documents by global id, ignoring case. A document with no log
          // item keeps its batch result.
          WorkItemExecutionLog executionLog = workItemStatistics.Items.FirstOrDefault(p => p.ItemID.Equals(itemResult.ID, StringComparison.OrdinalIgnoreCase));
          if (executionLog != null)
          {
            itemResult.ErrorCode = executionLog.State.ToString();
            itemResult.ErrorDescription = executionLog.State.ToString();
            // Every state other than Complete counts as a failure. The state name is used as both
            // the error code and the description.
            itemResult.hr = (executionLog.State == WorkItemStatus.Complete) ? 0 : unchecked((int)0x80004005);
          }
        }

        resultLog.Add(itemResult);
      }

      return resultLog.Select(p => p as _PublisherMeridianAPI._IResult).ToArray();
    }

    #endregion
  }

  #endregion MasterManagementQueue

  #region MasterManagementExtension

  internal class MasterManagementExtension : BCExtensionSink
  {
    public MasterManagementExtension()
      : base(new MasterManagementExtensionComposer())
    {
    }
  }

  #endregion MasterManagementExtension
}
