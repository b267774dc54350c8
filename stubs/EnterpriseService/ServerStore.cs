// Stand-in for the publishing server (not the real product): what a server keeps (jobs, queue,
// packages, import packages, users, render clusters, explorer configuration), one XML file per server
// URL, so separate runs share it. The files are in FENVETOR_ES_DIR (default <temp>/EnterpriseService).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.EnterpriseService.Contracts.DataContracts.ExplorerSettings;
using FenveTor.EnterpriseService.Contracts.DataContracts.Metadata;
using FenveTor.EnterpriseService.Contracts.DataContracts.Notifications;
using FenveTor.EnterpriseService.Contracts.DataContracts.Packages;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions;
using FenveTor.EnterpriseService.Contracts.Dms;

namespace FenveTor.EnterpriseService.Client.Services
{
  /// <summary>
  /// Holds all of one server's data as a single object that XmlSerializer reads and writes whole.
  /// Open turns the URL into a file path through FileOf and deserializes that file, or, when there
  /// is no file yet, returns an empty store with only Url set; Save recreates the file from the
  /// object. Call runs one open, call and optional save under the static gate lock, so a call sees
  /// the data as last saved and a changing call writes back everything it edited on the loaded
  /// object. The Next counters are kept in the file, so ids keep rising across runs.
  /// </summary>
  [XmlRoot("EnterpriseServer")]
  public class ServerStore
  {
    [XmlAttribute] public string Url;
    [XmlAttribute] public long NextQueueItemId = 1;
    [XmlAttribute] public int NextPackageId = 1;

    [XmlElement("Job")] public List<PublishingConfiguration> Jobs = new List<PublishingConfiguration>();
    [XmlElement("QueueItem")] public List<QueueItem> Queue = new List<QueueItem>();
    [XmlElement("Package")] public List<PackageRecord> Packages = new List<PackageRecord>();
    [XmlElement("ImportPackage")] public List<ImportPackage> ImportPackages = new List<ImportPackage>();
    [XmlElement("User")] public List<User> Users = new List<User>();
    [XmlElement("RenderCluster")] public List<RenderCapability> RenderClusters = new List<RenderCapability>();
    [XmlElement("Repository")] public List<ExplorerSpecification> Repositories = new List<ExplorerSpecification>();
    [XmlElement("ProductionView")] public List<ExplorerRepositoryView> ProductionViews = new List<ExplorerRepositoryView>();
    [XmlElement("LookupTable")] public List<LookupTable> LookupTables = new List<LookupTable>();
    [XmlElement("Toggle")] public List<Toggle> Toggles = new List<Toggle>();
    [XmlElement("WebAccessServer")] public List<string> WebAccessServers = new List<string>();
    [XmlElement("Execution")] public List<WorkItemStatistics> Executions = new List<WorkItemStatistics>();
    public M360Tenancy M360 = new M360Tenancy();

    static readonly XmlSerializer serializer = new XmlSerializer(typeof(ServerStore));
    static readonly object gate = new object();

    /// <summary>The server's file. An empty or malformed URL names no server: as with a server that
    /// does not answer, the call times out.</summary>
    public static string FileOf(string url)
    {
      Uri uri;
      if (string.IsNullOrEmpty(url) || !Uri.TryCreate(url, UriKind.Absolute, out uri) || (uri.Scheme != Uri.UriSchemeHttp && uri.Scheme != Uri.UriSchemeHttps))
      {
        throw new TimeoutException("The request to '" + url + "' timed out: no server answered.");
      }
      var dir = Environment.GetEnvironmentVariable("FENVETOR_ES_DIR");
      dir = string.IsNullOrEmpty(dir) ? Path.Combine(Path.GetTempPath(), "EnterpriseService") : dir;
      var name = new string((uri.Host + uri.AbsolutePath).ToLowerInvariant().TrimEnd('/').Select(c => char.IsLetterOrDigit(c) || c == '-' ? c : '_').ToArray());
      return Path.Combine(dir, name + ".xml");
    }

    /// <summary>The data of the server at the URL (empty for a server that keeps nothing yet).</summary>
    public static ServerStore Open(string url)
    {
      var file = FileOf(url);
      lock (gate)
      {
        if (!File.Exists(file)) return new ServerStore { Url = url };
        using (var stream = File.OpenRead(file)) return (ServerStore)serializer.Deserialize(stream);
      }
    }

    public void Save()
    {
      var file = FileOf(Url);
      lock (gate)
      {
        Directory.CreateDirectory(Path.GetDirectoryName(file));
        using (var stream = File.Create(file)) serializer.Serialize(stream, this);
      }
    }

    /// <summary>Runs one call against the server's data; a call that changes it stores it again.</summary>
    internal static T Call<T>(string url, Func<ServerStore, T> call, bool changes = false)
    {
      lock (gate)
      {
        var store = Open(url);
        var result = call(store);
        if (changes) store.Save();
        return result;
      }
    }

    internal PackageRecord Package(string repository, int id)
    {
      return Packages.FirstOrDefault(p => p.Is(repository) && p.Package.ID == id)
        ?? throw new InvalidOperationException("The package " + id + " does not exist in '" + repository + "'.");
    }
  }

  /// <summary>A package of a repository and its documents.</summary>
  public class PackageRecord
  {
    [XmlAttribute] public string Repository;
    public BceCollection Package;
    [XmlElement("Document")] public List<CollectionDocument> Documents = new List<CollectionDocument>();

    internal bool Is(string repository) => string.Equals(Repository, repository, StringComparison.OrdinalIgnoreCase);
  }

  public class LookupTable
  {
    [XmlAttribute] public string Name;
    [XmlElement("Value")] public List<string> Values = new List<string>();
  }

  public class Toggle
  {
    [XmlAttribute] public string Name;
    [XmlAttribute] public string Description;
    [XmlAttribute] public bool Enable;
  }

  /// <summary>The tenancy of the cloud project portal the server links to.</summary>
  public class M360Tenancy
  {
    [XmlAttribute] public string TenancyName;
    [XmlAttribute] public bool UserSettingForLicense;
    [XmlElement("User")] public List<string> Users = new List<string>();
    [XmlElement("ProjectType")] public List<M360ProjectType> ProjectTypes = new List<M360ProjectType>();
    [XmlElement("Project")] public List<M360Project> Projects = new List<M360Project>();
  }

  public class M360ProjectType
  {
    [XmlAttribute] public string Id;
    [XmlAttribute] public string Name;
  }

  public class M360Project
  {
    [XmlAttribute] public string Number;
    [XmlAttribute] public string Name;
    [XmlAttribute] public string TypeId;
    [XmlAttribute] public string CreatedBy;
    [XmlAttribute] public bool Linked;
    [XmlElement("User")] public List<string> Users = new List<string>();
    [XmlElement("Member")] public List<string> Members = new List<string>();
  }
}
