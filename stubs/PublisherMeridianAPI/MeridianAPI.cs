// Stand-in for the publisher's COM interface library (not the real product): the interfaces the COM
// classes of part 009 implement for the host's scripts, with only the members those classes have.
using System;

namespace FenveTor.Publisher.MeridianAPI
{
  /// <summary>The result of one document of a master-management call.</summary>
  public interface _IResult
  {
    string ID { get; }
    int hr { get; }
    string ErrorDescription { get; }
    string ErrorCode { get; }
  }

  public interface _IMasterManagementQueue
  {
    void Init(object Repository, int ParentWindow, object Services);
    _IResult[] ImportMasters(string ProjectID, string ProjectPath, string ProjectTypeName, string ProjectTypeDisplayName);
    _IResult[] DownloadMasters(string[] DocIDs, bool RequestOwnership);
    _IResult[] UploadMasters(string[] DocIDs, bool ReleaseOwnership);
    _IResult[] DeleteMasterDocuments(string[] DocIDs);
  }

  /// <summary>The state of an export package. Open is a package that was never closed or sent.</summary>
  public enum _BcEsCollectionStatus
  {
    Open,
    Preparing,
    Exported,
    Aborted,
  }

  /// <summary>The state of an import package as the publishing server reports it (Received: not
  /// yet imported).</summary>
  public enum _BcEsImportPackageState
  {
    Received,
  }

  public interface _IBcEsCollectionService
  {
    void Init(string serverUrl, string userName, string password);
    string RepositoryName { get; set; }
    _IBcEsCollection CreateNewPackage(string name);
    _IBcEsCollection GetCollectionByID(int collectionID);
    _IBcEsCollection GetPackageByName(string name);
    object GetPackagesForDocument(string meridianDocumentID, int pageIndex, int pageSize);
    object GetAllPackages(int pageIndex, int pageSize);
    object GetExportJobs(bool toM360);
  }

  public interface _IBcEsCollection
  {
    int ID { get; }
    string Name { get; set; }
    string Description { get; set; }
    string Recipient { get; set; }
    string Company { get; set; }
    string JobName { get; set; }
    int ContentIncluded { get; set; }
    void Update();
    _BcEsCollectionStatus Status { get; }
    string PackageURL { get; }
    object GetDocuments(object propertyNames = null);
    bool IsDocumentInPackage(string DocGlobalID);
    bool IsDocumentOutdatedInPackage(string DocGlobalID);
    int AddDocument(string meridianDocumentID);
    void RemoveDocument(string meridianDocumentID);
    void Send();
    void Close();
    void Abort();
    void Reopen();
    DateTime Created { get; }
    string Owner { get; }
    bool Shared { get; set; }
    int ProjectID { get; set; }
    string ProjectName { get; set; }
    string PortalURL { get; }
  }

  public interface _IBcEsJob
  {
    string Name { get; }
    string DisplayName { get; }
  }

  public interface _IBcEsExplorerConfiguration
  {
    void Init(string serverUrl, string userName, string password);
    object GetRepositoryCollection();
    string GetEnterpriseServiceWebRootURL(bool config);
    string GetM360TenancyName();
    object GetM360Projects(int projectType);
    object GetM360ProjectUsers(string projectNumber);
    object GetM360ProjectMembers(string projectNumber);
    string GetM360ProjectURL(string projectNumber);
    string GetProjectDocumentURL(string tenantSubDomain, string projectNumber, string documentNumberorGlobalID);
    bool GetUserSettingForLicense();
    string GetM360NativeViewerURL(string derivativeURN);
    object GetM360Users();
    object GetM360ProjectTypes();
    string CreateM360Project(string projectTypeId, string projectTypeName, string projectNumber, string projectName, string createdBy);
    void LinkM360Project(string projectNumber, string projectName);
    void UnlinkM360Project(string projectNumber, string projectName);
    object GetLookupTables();
    object GetToggles(string toggleName);
    object GetWebAccessServers();
  }

  public interface _IBcEsExplorerSpecification
  {
    int ID { get; }
    bool Active { get; }
    string Name { get; }
  }

  public interface _IBcEsImportPackageService
  {
    void Init(string serverUrl, string userName, string password);
    object GetImportPackagesForMeridianID(string meridianID);
  }

  public interface _IBcEsImportPackage
  {
    int ID { get; }
    string Name { get; }
    string Description { get; }
    string CreatedBy { get; }
    _BcEsImportPackageState Status { get; }
    string StatusMessage { get; }
    string ExecutionID { get; }
    DateTime ReceivedDate { get; }
    string InputFilePath { get; }
    DateTime LastScannedDate { get; }
    int ProfileID { get; }
    string ContentFolderOrFile { get; }
    bool UIUnattendedYN { get; }
    bool AutoImportYN { get; }
  }

  /// <summary>Title-block and reference update jobs the host queues for a document.</summary>
  public interface IBSECUpdateContentQueue
  {
    void UpdateTBToDocument(object document, object services);
    void UpdateTBFromDocument(object document, object services);
    void UpdateReferences(object document, object services);
  }
}

namespace FenveTor.Publisher.MeridianAPI.Local
{
  /// <summary>A message row shown in a grid in place of the data that could not be read.</summary>
  public class FailedErrorMessage<T>
  {
    public FailedErrorMessage(T message)
    {
      Message = message;
    }

    public T Message { get; private set; }
  }
}
