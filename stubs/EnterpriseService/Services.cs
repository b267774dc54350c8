// Stand-in for the publishing server's client library (not the real product): the per-area clients a
// ServiceHelper hands out. Each call works on the data the server at the URL keeps (ServerStore).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.EnterpriseService.Contracts.DataContracts.ExplorerSettings;
using FenveTor.EnterpriseService.Contracts.DataContracts.Metadata;
using FenveTor.EnterpriseService.Contracts.DataContracts.Notifications;
using FenveTor.EnterpriseService.Contracts.DataContracts.Packages;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions;
using FenveTor.EnterpriseService.Contracts.Discovery;
using FenveTor.EnterpriseService.Contracts.Dms;
using FenveTor.Publisher.MeridianAPI;

namespace FenveTor.EnterpriseService.Client.Services
{
  public abstract class ServiceClient
  {
    protected ServiceClient(string url, string userName)
    {
      Url = url;
      UserName = userName;
    }

    protected string Url { get; private set; }
    protected string UserName { get; private set; }

    protected T Read<T>(Func<ServerStore, T> call) => ServerStore.Call(Url, call);

    protected T Write<T>(Func<ServerStore, T> call) => ServerStore.Call(Url, call, true);

    protected string Root => Url.TrimEnd('/');

    protected static bool Same(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
  }

  public class ConfigurationService : ServiceClient
  {
    public ConfigurationService(string url, string userName) : base(url, userName) { }

    public void Ping(string clientName) => Read(s => s);

    public string GetEnterpriseServiceWebRootURL(bool config) => Read(s => Root + (config ? "/Administration" : "/Explorer"));

    /// <summary>The queue of the repository as a page (written next to the server's file).</summary>
    public string GetPublisherQueueURL(string repository)
    {
      return Read(s =>
      {
        var html = new StringBuilder("<html><body><h1>Publisher queue: " + WebUtility.HtmlEncode(repository) + "</h1><table border=\"1\">");
        html.Append("<tr><th>Id</th><th>Job</th><th>Target</th><th>Document</th><th>Revision</th><th>User</th><th>Status</th><th>Created</th></tr>");
        foreach (var item in s.Queue.Where(i => Same((i.Source as MeridianSpecification)?.DataStore, repository)))
        {
          html.Append("<tr>");
          foreach (var cell in new object[] { item.Id, item.JobId, item.Target?.Name, item.Document?.Path, item.Document?.Revision, item.UserName, item.Status, item.Created })
            html.Append("<td>" + WebUtility.HtmlEncode(Convert.ToString(cell, CultureInfo.InvariantCulture)) + "</td>");
          html.Append("</tr>");
        }
        var file = Path.ChangeExtension(ServerStore.FileOf(Url), ".queue.html");
        Directory.CreateDirectory(Path.GetDirectoryName(file));
        File.WriteAllText(file, html.Append("</table></body></html>").ToString());
        return new Uri(file).AbsoluteUri;
      });
    }

    public WorkItemStatistics GetWorkItemLogs(string executionId) => Read(s => s.Executions.FirstOrDefault(e => e.ExecutionID == executionId));

    public List<LookupTable> GetLookupTables() => Read(s => s.LookupTables);

    /// <summary>The toggles of those names; null names all.</summary>
    public List<Toggle> GetToggles(List<string> names) => Read(s => s.Toggles.Where(t => names == null || names.Contains(t.Name, StringComparer.OrdinalIgnoreCase)).ToList());

    public List<string> GetWebAccessServers() => Read(s => s.WebAccessServers);
  }

  public class PublishingConfigurationService : ServiceClient
  {
    public PublishingConfigurationService(string url, string userName) : base(url, userName) { }

    public PublishingConfiguration GetPublishingConfigurationByName(string name, bool throwIfNotFound)
    {
      var job = Read(s => s.Jobs.FirstOrDefault(j => Same(j.Name, name)));
      if (job == null && throwIfNotFound) throw new InvalidOperationException("The job '" + name + "' does not exist.");
      return job;
    }

    /// <summary>The jobs from systems of the source kind to the target kind (null: any); a name that
    /// is not empty must be one of the job's source (target) systems.</summary>
    public List<PublishingConfiguration> GetConfigurationsBySystemType(DmsCategory sourceType, DmsCategory? targetType, string sourceName, string targetName)
    {
      return Read(s => s.Jobs.Where(j => j.SourceDmsCategory == sourceType && (targetType == null || j.TargetDmsCategory == targetType)
        && (string.IsNullOrEmpty(sourceName) || j.SourceSystems.Any(x => Same(x.Name, sourceName)))
        && (string.IsNullOrEmpty(targetName) || j.TargetSystems.Any(x => Same(x.Name, targetName)))).ToList());
    }
  }

  public class PublishingQueueService : ServiceClient
  {
    public PublishingQueueService(string url, string userName) : base(url, userName) { }

    /// <summary>Queues each document for the job and target. With preventDuplicate, a document already
    /// waiting for the same job and target is not queued again: it comes back with Id 0 and the reason,
    /// or, unless continueOnDuplicate, the whole call fails and queues nothing.</summary>
    public List<QueueItem> EnqueueItems(string jobId, DmsSpecification source, DmsSpecification target, QueueDocument[] documents,
      string userName, bool preventDuplicate, bool continueOnDuplicate)
    {
      return Write(s =>
      {
        if (!s.Jobs.Any(j => j.Name == jobId)) throw new InvalidOperationException("The job '" + jobId + "' does not exist.");
        var items = documents.Select(d => new QueueItem { JobId = jobId, Source = source, Target = target, Document = d, UserName = userName, Status = "Queued", Created = DateTime.Now }).ToList();
        foreach (var item in items)
        {
          var waiting = s.Queue.FirstOrDefault(q => preventDuplicate && q.Status == "Queued" && q.JobId == jobId && Same(q.Target?.Name, target?.Name) && Same(q.Document.Id, item.Document.Id));
          if (waiting != null) item.ProcessComments = "'" + item.Document.Path + "' is already queued for job '" + jobId + "' (item " + waiting.Id + ").";
        }
        var duplicates = items.Where(i => i.ProcessComments != null).ToList();
        if (duplicates.Any() && !continueOnDuplicate) throw new InvalidOperationException(string.Join(Environment.NewLine, duplicates.Select(i => i.ProcessComments)));
        foreach (var item in items.Except(duplicates))
        {
          item.Id = s.NextQueueItemId++;
          s.Queue.Add(item);
        }
        return items;
      });
    }
  }

  public class RenditionService : ServiceClient
  {
    public RenditionService(string url, string userName) : base(url, userName) { }

    public List<RenderCapability> GetRenderCapabilities() => Read(s => s.RenderClusters);
  }

  public class ExplorerConfigurationService : ServiceClient
  {
    public ExplorerConfigurationService(string url, string userName) : base(url, userName) { }

    public List<ExplorerRepositoryView> GetAllProductionViews() => Read(s => s.ProductionViews);

    public List<ExplorerSpecification> GetRepositoryCollection() => Read(s => s.Repositories);
  }

  public class CollectionsService : ServiceClient
  {
    public CollectionsService(string url, string userName) : base(url, userName) { }

    /// <summary>A new package (ID -1) of the user, or the package's edited fields stored.</summary>
    public BceCollection CreateOrUpdateCollection(string repository, BceCollection collection, out bool created)
    {
      var isNew = created = collection.ID <= 0;
      return Write(s =>
      {
        if (isNew)
        {
          collection.ID = s.NextPackageId++;
          collection.Created = DateTime.Now;
          collection.Status = _BcEsCollectionStatus.Open;
          collection.Owner = new CollectionOwner { Name = string.IsNullOrEmpty(UserName) ? Environment.UserName : UserName };
          s.Packages.Add(new PackageRecord { Repository = repository, Package = collection });
          return collection;
        }
        var stored = s.Package(repository, collection.ID).Package;
        stored.Name = collection.Name;
        stored.Type = collection.Type;
        stored.Description = collection.Description;
        stored.JobName = collection.JobName;
        stored.Recipient = collection.Recipient;
        stored.Company = collection.Company;
        stored.IncludeContent = collection.IncludeContent;
        stored.Shared = collection.Shared;
        stored.ProjectID = collection.ProjectID;
        stored.ProjectName = collection.ProjectName;
        return stored;
      });
    }

    public BceCollection GetCollectionByID(string repository, int id) =>
      Read(s => s.Packages.FirstOrDefault(p => p.Is(repository) && p.Package.ID == id)?.Package);

    public BceCollection GetPackageByName(string repository, string name) =>
      Read(s => s.Packages.FirstOrDefault(p => p.Is(repository) && Same(p.Package.Name, name))?.Package);

    public List<BceCollection> GetAllCollections(string repository, int pageIndex, int pageSize) =>
      Read(s => s.Packages.Where(p => p.Is(repository)).Select(p => p.Package).Skip(pageIndex * pageSize).Take(pageSize).ToList());

    public List<BceCollection> GetPackagesForDocument(string repository, string documentId, int pageIndex, int pageSize) =>
      Read(s => s.Packages.Where(p => p.Is(repository) && p.Documents.Any(d => Same(d.GlobalID, documentId)))
        .Select(p => p.Package).Skip(pageIndex * pageSize).Take(pageSize).ToList());

    public List<CollectionDocument> GetCollectionDocuments(string repository, int id, List<string> propertyNames) =>
      Read(s => s.Package(repository, id).Documents);

    /// <summary>Adds the document (1); a document already in the package counts as changed (0).</summary>
    public int AddDocumentToCollection(string repository, int id, string documentId)
    {
      return Write(s =>
      {
        var package = s.Package(repository, id);
        var document = package.Documents.FirstOrDefault(d => Same(d.GlobalID, documentId));
        if (document != null)
        {
          document.ModificationDate = DateTime.Now;
          return 0;
        }
        package.Documents.Add(new CollectionDocument { GlobalID = documentId, ModificationDate = DateTime.Now });
        return 1;
      });
    }

    public void RemoveDocumentFromCollection(string repository, int id, string documentId) =>
      Write(s => s.Package(repository, id).Documents.RemoveAll(d => Same(d.GlobalID, documentId)));
  }

  public class ExportPackageService : ServiceClient
  {
    public ExportPackageService(string url, string userName) : base(url, userName) { }

    public ServiceClientWrapper<IBCDataPackageService> CreateChannel() => new ServiceClientWrapper<IBCDataPackageService>(new DataPackageChannel(Url, UserName));

    /// <summary>Moves the package to the state; exporting stamps its documents.</summary>
    public void UpdatePackageState(string repository, int id, StaticCollectionStatus state)
    {
      Write(s =>
      {
        var package = s.Package(repository, id);
        package.Package.Status = (_BcEsCollectionStatus)(int)state;
        if (state == StaticCollectionStatus.Exported) package.Documents.ForEach(d => d.LastExported = DateTime.Now);
        return package;
      });
    }

    class DataPackageChannel : ServiceClient, IBCDataPackageService
    {
      public DataPackageChannel(string url, string userName) : base(url, userName) { }

      public List<PublishingConfiguration> GetAllDataPackageJobs() => Read(s => s.Jobs);
    }
  }

  /// <summary>An open channel to a service; disposing it closes the channel.</summary>
  public sealed class ServiceClientWrapper<T> : IDisposable
  {
    public ServiceClientWrapper(T client) { Client = client; }

    public T Client { get; private set; }

    public void Dispose() { Client = default(T); }
  }

  public class ImportPackageService : ServiceClient
  {
    public ImportPackageService(string url, string userName) : base(url, userName) { }

    public IList<ImportPackage> GetImportPackagesForMeridianID(string meridianId) =>
      Read(s => s.ImportPackages.Where(p => p.MeridianIDs.Contains(meridianId, StringComparer.OrdinalIgnoreCase)).ToList());
  }

  public class UserManagementService : ServiceClient
  {
    public UserManagementService(string url, string userName) : base(url, userName) { }

    public User GetUserByID(int id) => Read(s => s.Users.FirstOrDefault(u => u.ID == id));
  }

  public class Meridian360Service : ServiceClient
  {
    public Meridian360Service(string url, string userName) : base(url, userName) { }

    M360Project Project(ServerStore s, string number) =>
      s.M360.Projects.FirstOrDefault(p => Same(p.Number, number)) ?? throw new InvalidOperationException("The project '" + number + "' does not exist.");

    public string GetM360TenancyName() => Read(s => s.M360.TenancyName);
    public List<M360Project> GetM360Projects(int projectType) => Read(s => s.M360.Projects.Where(p => p.TypeId == projectType.ToString(CultureInfo.InvariantCulture)).ToList());
    public List<string> GetM360ProjectUsers(string projectNumber) => Read(s => Project(s, projectNumber).Users);
    public List<string> GetM360ProjectMembers(string projectNumber) => Read(s => Project(s, projectNumber).Members);
    public string GetM360ProjectURL(string projectNumber) => Read(s => Root + "/M360/" + s.M360.TenancyName + "/" + Project(s, projectNumber).Number);
    public string GetProjectDocumentURL(string tenantSubDomain, string projectNumber, string document) => Root + "/M360/" + tenantSubDomain + "/" + projectNumber + "/" + document;
    public bool GetUserSettingForLicense() => Read(s => s.M360.UserSettingForLicense);
    public string GetM360NativeViewerURL(string derivativeURN) => Root + "/M360/Viewer?urn=" + Uri.EscapeDataString(derivativeURN ?? "");
    public List<string> GetM360Users() => Read(s => s.M360.Users);
    public List<M360ProjectType> GetM360ProjectTypes() => Read(s => s.M360.ProjectTypes);

    public string CreateM360Project(string projectTypeId, string projectTypeName, string projectNumber, string projectName, string createdBy)
    {
      return Write(s =>
      {
        if (s.M360.Projects.Any(p => Same(p.Number, projectNumber))) throw new InvalidOperationException("The project '" + projectNumber + "' exists already.");
        s.M360.Projects.Add(new M360Project { Number = projectNumber, Name = projectName, TypeId = projectTypeId, CreatedBy = createdBy });
        return projectNumber;
      });
    }

    public void LinkM360Project(string projectNumber, string projectName) => Write(s => Project(s, projectNumber).Linked = true);

    public void UnlinkM360Project(string projectNumber, string projectName) => Write(s => Project(s, projectNumber).Linked = false);
  }
}
