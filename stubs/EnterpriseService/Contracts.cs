// Stand-in for the publishing server's data contracts (not the real product): the records the
// server keeps and hands out, with only the members part 009 uses.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Xml.Serialization;
using System.Xml.Linq;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.Publisher.MeridianAPI;

namespace FenveTor.EnterpriseService.Contracts.DataContracts
{
  public enum DmsCategory { Meridian, GarveTia, M360 }

  /// <summary>A repository of the explorer configuration.</summary>
  public class ExplorerSpecification
  {
    public int ID;
    public bool Active;
    public string Name;
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.Metadata
{
  public class User
  {
    public int ID;
    public string Name;
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.Publishing
{
  public enum PublishBehavior { PublishDocumentsToTargets, RenditionMerge, RenditionCascade, UpdateContent }

  public enum UpdateJobTypeEnum { UpdateRendition, FromDocument, ToDocument }

  /// <summary>A system a job reads from or writes to; Name identifies it.</summary>
  [XmlInclude(typeof(MeridianSpecification))]
  public class DmsSpecification
  {
    public string Name;
  }

  /// <summary>A vault: its data store on a server. Its text form is server\data store.</summary>
  public class MeridianSpecification : DmsSpecification
  {
    public string DataStore;
    public string Server;

    public override string ToString() => Server + "\\" + DataStore;
  }

  public class CommonJobSettings
  {
    public string FeedbackPropertyName;
  }

  /// <summary>A publishing job as the server keeps it.</summary>
  public class PublishingConfiguration
  {
    public string Name;
    public string DisplayName;
    public bool IsActive;
    public PublishBehavior Behavior;
    public UpdateJobTypeEnum UpdateJobType;
    public DmsCategory SourceDmsCategory;
    public DmsCategory TargetDmsCategory;
    public string TargetClusterName;
    [XmlArrayItem("System")] public Collection<DmsSpecification> SourceSystems = new Collection<DmsSpecification>();
    [XmlArrayItem("System")] public Collection<DmsSpecification> TargetSystems = new Collection<DmsSpecification>();
    public CommonJobSettings CommonJobSettings = new CommonJobSettings();
  }

  /// <summary>A job and one of its targets (by position). Its text form is XML:
  /// &lt;PublishingRoute JobId="..." JobDisplayName="..." TargetName="..." TargetId="0" /&gt;.</summary>
  public class PublishingRoute
  {
    public PublishingRoute() { }

    public PublishingRoute(string jobId, string jobDisplayName, string targetName, uint? targetId)
    {
      JobId = jobId;
      JobDisplayName = jobDisplayName;
      TargetName = targetName;
      TargetId = targetId;
    }

    public string JobId { get; set; }
    public string JobDisplayName { get; set; }
    public string TargetName { get; set; }
    public uint? TargetId { get; set; }

    /// <summary>Reads the XML form; a text that is not XML is taken as a job name with no target.</summary>
    public static PublishingRoute Parse(string text)
    {
      if (text == null) throw new ArgumentNullException(nameof(text));
      if (!text.TrimStart().StartsWith("<")) return new PublishingRoute { JobId = text };
      var e = XElement.Parse(text);
      var target = (string)e.Attribute("TargetId");
      return new PublishingRoute((string)e.Attribute("JobId"), (string)e.Attribute("JobDisplayName"), (string)e.Attribute("TargetName"),
        string.IsNullOrEmpty(target) ? (uint?)null : uint.Parse(target));
    }

    public override string ToString()
    {
      return new XElement("PublishingRoute", new XAttribute("JobId", JobId ?? ""), new XAttribute("JobDisplayName", JobDisplayName ?? ""),
        new XAttribute("TargetName", TargetName ?? ""), TargetId.HasValue ? new XAttribute("TargetId", TargetId.Value) : null).ToString();
    }
  }

  public class QueueItemProperty
  {
    public string Name;
    public object Value;
  }

  /// <summary>A document (version) handed to the queue.</summary>
  [Serializable]
  public class QueueDocument
  {
    public string Id;
    public string Path;
    public int Revision;
    public string RevisionId;
    public string PublishOptions;
    public string RenderOptions;
    [XmlArrayItem("Property")] public Collection<QueueItemProperty> Properties = new Collection<QueueItemProperty>();
  }

  /// <summary>An entry of the publishing queue. Id 0 marks a document that was not queued; the
  /// reason is in ProcessComments.</summary>
  public class QueueItem
  {
    public long Id;
    public string JobId;
    public DmsSpecification Source;
    public DmsSpecification Target;
    public QueueDocument Document;
    public string UserName;
    public string Status;
    public DateTime Created;
    public string ProcessComments;
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.Renditions
{
  /// <summary>What one engine of a render cluster can do.</summary>
  [XmlInclude(typeof(LookUpList.LookUpListCapability))]
  public class EngineCapability
  {
  }

  /// <summary>A render cluster (machine) and its engines.</summary>
  public class RenderCapability
  {
    public string MachineName;
    [XmlArrayItem("Engine")] public List<EngineCapability> Engines = new List<EngineCapability>();
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.Renditions.LookUpList
{
  /// <summary>The value lists of an engine that renders pages.</summary>
  public class LookUpListCapability : EngineCapability
  {
    public List<string> PageColorNames = new List<string>();
    public List<string> PageLayoutNames = new List<string>();
    public List<string> PageOrientationNames = new List<string>();
    public List<string> PageMediaSizeNames = new List<string>();
    public List<string> PenStyleNames = new List<string>();
    public List<string> XODResolutions = new List<string>();
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.ExplorerSettings
{
  public class ExplorerRepositoryView
  {
    public string RepositoryName;
    public string ViewId;
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.Packages
{
  /// <summary>A package of documents received from outside; MeridianIDs are the vault documents it
  /// brought in.</summary>
  public class ImportPackage
  {
    public int ID { get; set; }
    public string Name { get; set; }
    public string Description { get; set; }
    public int CreatedByUserID { get; set; }
    public _BcEsImportPackageState Status { get; set; }
    public string StatusMessage { get; set; }
    public string ExecutionID { get; set; }
    public DateTime ReceivedDate { get; set; }
    public string InputFilePath { get; set; }
    public DateTime? LastScannedDate { get; set; }
    public int ProfileID { get; set; }
    public string ContentFolderOrFile { get; set; }
    public bool UIUnattendedYN { get; set; }
    public bool AutoImportYN { get; set; }
    [XmlElement("MeridianID")] public List<string> MeridianIDs { get; set; } = new List<string>();
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.MasterManagement
{
  public class JobQueuedResponse
  {
    public string ExecutionID;
  }

  public class DocumentResult
  {
    public string GlobalID;
    public bool Failed;
    public string ErrorDescription;
  }

  public class DocumentBatchRequestResult
  {
    public JobQueuedResponse JobQueuedResponse;
    public List<DocumentResult> Documents = new List<DocumentResult>();
  }
}

namespace FenveTor.EnterpriseService.Contracts.DataContracts.Notifications
{
  public enum WorkItemStatus { Pending, Complete, Failed }

  public class WorkItemExecutionLog
  {
    public string ItemID;
    public WorkItemStatus State;
  }

  /// <summary>The log of one execution of a job.</summary>
  public class WorkItemStatistics
  {
    [XmlAttribute] public string ExecutionID;
    [XmlElement("Item")] public List<WorkItemExecutionLog> Items = new List<WorkItemExecutionLog>();
  }
}

namespace FenveTor.EnterpriseService.Contracts.Dms
{
  public enum StaticCollectionType { UserCollection }

  /// <summary>The states a package is moved to; the same values as the package's status.</summary>
  public enum StaticCollectionStatus { Open, Preparing, Exported, Aborted }

  public class CollectionOwner
  {
    public string Name;
  }

  /// <summary>An export package (collection) of a repository.</summary>
  public class BceCollection
  {
    public int ID { get; set; }
    public string Name { get; set; }
    public StaticCollectionType Type { get; set; }
    public _BcEsCollectionStatus Status { get; set; }
    public string Description { get; set; }
    public DateTime Created { get; set; }
    public string JobName { get; set; }
    public string Recipient { get; set; }
    public string Company { get; set; }
    public int IncludeContent { get; set; }
    public CollectionOwner Owner { get; set; }
    public bool Shared { get; set; }
    public int ProjectID { get; set; }
    public string ProjectName { get; set; }
    public string PortalURL { get; set; }
  }

  /// <summary>A document of a package: when it was added (or added again) and last exported.</summary>
  public class CollectionDocument
  {
    public string GlobalID;
    public DateTime ModificationDate;
    public DateTime? LastExported;
  }
}

namespace FenveTor.EnterpriseService.Contracts.Discovery
{
  /// <summary>The channel contract of the data-package service.</summary>
  public interface IBCDataPackageService
  {
    List<DataContracts.Publishing.PublishingConfiguration> GetAllDataPackageJobs();
  }
}
