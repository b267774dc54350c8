/*
 * Exposes enterprise-service collections (packages) to COM callers through two classes.
 * BcEsCollectionService opens a ServiceHelper in Init and looks up, creates or lists collections
 * for the repository named in RepositoryName. BcEsCollection wraps one BceCollection together with
 * that helper and repository name. Init must run before any other call, since every method goes
 * through _services, and RepositoryName should be set first because each BcEsCollection copies it
 * when built. Setters on BcEsCollection change only the local BceCollection until Update sends it
 * back, while Send, Close, Abort and Reopen go straight to the export package service.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.EnterpriseService.Client;
using FenveTor.EnterpriseService.Contracts.Dms;
using FenveTor.EnterpriseService.Client.Services;
using FenveTor.EnterpriseService.Contracts.DataContracts;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.EnterpriseService.Contracts.Discovery;

namespace FenveTor.Publisher.MeridianUI.Services
{
    /// <summary>
    /// This contains the COM APIs that will be used to integrate ES with Meridian
    /// </summary>
    [ComVisible(true)]
    [Guid("3494988F-E0AB-4ABE-8287-CFA2A2E5000E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.CollectionService")]
    public class BcEsCollectionService : MeridianAPI._IBcEsCollectionService
    {
        /// <summary>
        /// Null until Init runs; every other member dereferences it, so a call made before Init
        /// throws NullReferenceException.
        /// </summary>
        ServiceHelper _services = null;

        void MeridianAPI._IBcEsCollectionService.Init(string serverUrl, string userName, string password)
        {
            // Create the services for the web client
            _services = new ServiceHelper(serverUrl, userName, password);
        }

        /// <summary>
        /// Passed as the repository to every service call and copied into each BcEsCollection when
        /// it is created, so changing it later does not move collections already handed out.
        /// </summary>
        public string RepositoryName { get; set; }


        MeridianAPI._IBcEsCollection MeridianAPI._IBcEsCollectionService.CreateNewPackage(string name)
        {
            bool newPackage = false;
            // Sends a fresh user collection with ID -1 and the given name through
            // CreateOrUpdateCollection, then wraps whatever collection the service returns.
            BceCollection bc = _services.CollectionsService.CreateOrUpdateCollection(RepositoryName,
                new BceCollection
                {
                    ID = -1,
                    Name = name,
                    Type = StaticCollectionType.UserCollection
                }, out newPackage);

            return BceCollectionToBcEsCollection(bc);
        }

        MeridianAPI._IBcEsCollection MeridianAPI._IBcEsCollectionService.GetCollectionByID(int collectionID)
        {
            BceCollection bc = _services.CollectionsService.GetCollectionByID(RepositoryName, collectionID);
            // A null result from the lookup becomes a null COM reference rather than a wrapper
            // (see the mapper below).
            return BceCollectionToBcEsCollection(bc);
        }

        MeridianAPI._IBcEsCollection MeridianAPI._IBcEsCollectionService.GetPackageByName(string name)
        {
            BceCollection bc = _services.CollectionsService.GetPackageByName(RepositoryName, name);
            return BceCollectionToBcEsCollection(bc);
        }

        object MeridianAPI._IBcEsCollectionService.GetPackagesForDocument(string meridianDocumentID, int pageIndex, int pageSize)
        {
            // Paging is done by the service; each returned collection is wrapped and boxed so the
            // caller gets a variant array.
            return (from bc in _services.CollectionsService.GetPackagesForDocument(RepositoryName, meridianDocumentID, pageIndex, pageSize)
                    select (object)BceCollectionToBcEsCollection(bc)).ToArray();
        }

        object MeridianAPI._IBcEsCollectionService.GetAllPackages(int pageIndex, int pageSize)
        {
            // The type filter runs after the service has paged, so a page can hold fewer than
            // pageSize items, or none, even when later pages still have user collections.
            return (from bc in _services.CollectionsService.GetAllCollections(RepositoryName, pageIndex, pageSize)
                    where bc.Type == StaticCollectionType.UserCollection
                    select (object)BceCollectionToBcEsCollection(bc)).ToArray();
        }

        object MeridianAPI._IBcEsCollectionService.GetExportJobs(bool toM360)
        {
            List<PublishingConfiguration> jobs;
            // The channel is disposed at the end of the using block, which is why the jobs are
            // materialized with ToList inside it before being projected.
            using (ServiceClientWrapper<IBCDataPackageService> wrapper = _services.ExportPackageService.CreateChannel())
            {
                // get all publishing jobs
                jobs = (from j in wrapper.Client.GetAllDataPackageJobs()
                        where j.SourceDmsCategory == DmsCategory.Meridian &&
                        (toM360 ? (j.TargetDmsCategory == DmsCategory.M360) : true) &&
                        j.SourceSystems.Any(p => p.Name.Equals(RepositoryName, StringComparison.InvariantCultureIgnoreCase))
                        select j).ToList();
            }

            // Only Name and DisplayName cross over to COM, as BcEsJob objects in an object array.
            return (from pc in jobs
                    select (object)new BcEsJob { DisplayName = pc.DisplayName, Name = pc.Name }).ToArray();
        }
        /// <summary>
        /// Every wrapper shares this service's helper and its current RepositoryName; null in gives
        /// null out.
        /// </summary>
        private MeridianAPI._IBcEsCollection BceCollectionToBcEsCollection(BceCollection bc)
        {
            if (bc == null) return null;
            return new BcEsCollection(_services, RepositoryName, bc);
        }
    }

    /// <summary>
    /// This contains the COM APIs that will be used to manage export packages
    /// </summary>
    [ComVisible(true)]
    [Guid("3775615B-8915-4460-9522-F3C709790046")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.Collection")]
    public class BcEsCollection : MeridianAPI._IBcEsCollection
    {
        /// <summary>
        /// Helper and repository name come from the creating service and are reused for every call
        /// this collection makes.
        /// </summary>
        ServiceHelper _services = null;
        string _repositoryName;
        /// <summary>
        /// Local copy of the collection contract; the read/write properties below work on it
        /// directly.
        /// </summary>
        BceCollection _bc;

        internal BcEsCollection(ServiceHelper sh, string repositoryName, BceCollection bc)
        {
            _services = sh;
            _repositoryName = repositoryName;
            _bc = bc;
        }


        public int ID
        {
            get
            {
                // Reads from the local copy, so it reflects the last load or Update, not the
                // server's current state.
                return _bc.ID;
            }
        }

        public string Name
        {
            get
            {
                return _bc.Name;
            }
            set
            {
                _bc.Name = value;
            }
        }

        public string Description
        {
            get
            {
                return _bc.Description;
            }
            set
            {
                _bc.Description = value;
            }
        }

        public string Recipient
        {
            get
            {
                return _bc.Recipient;
            }
            set
            {
                _bc.Recipient = value;
            }
        }


        public string Company
        {
            get
            {
                return _bc.Company;
            }
            set
            {
                _bc.Company = value;
            }
        }

        public string JobName
        {
            get
            {
                return _bc.JobName;
            }
            set
            {
                _bc.JobName = value;
            }
        }

        /// <summary>
        /// Maps straight to IncludeContent as an integer; the code places no limit on its range.
        /// </summary>
        public int ContentIncluded
        {
            get
            {
                return _bc.IncludeContent;
            }
            set
            {
                _bc.IncludeContent = value;
            }
        }

        public void Update()
        {
            bool created = false;
            // Sends the local copy, including any changes made through the setters, and replaces
            // it with the service's result, so server-set fields such as ID and Status are taken
            // from the response.
            _bc = _services.CollectionsService.CreateOrUpdateCollection(_repositoryName, _bc, out created);
        }

        public MeridianAPI._BcEsCollectionStatus Status
        {
            get
            {
                return _bc.Status;
            }
        }

        public string PackageURL
        {
            get
            {
                // Example: with root URL R, repository "Main" and ID 7 this yields
                // "R?RN=Main&ViewCat=Package&PackageID=7".
                string s = _services.ConfigurationService.GetEnterpriseServiceWebRootURL(false);

                return string.Format("{0}?RN={1}&ViewCat=Package&PackageID={2}", s, _repositoryName, _bc.ID);
            }
        }

        public object GetDocuments(object propertyNames = null)
        {
            // The empty property list is passed to the service; only each document's GlobalID is
            // returned to the caller.
            List<string> props = new List<string>();
            // get documents
            var col = _services.CollectionsService.GetCollectionDocuments(_repositoryName, _bc.ID, props);
            return (from c in col
                    select (object)c.GlobalID).ToArray();
        }

        public bool IsDocumentInPackage(string DocGlobalID)
        {
            List<string> props = new List<string>();
            // Fetches the whole document list on each call and compares global IDs ignoring case.
            var col = _services.CollectionsService.GetCollectionDocuments(_repositoryName, _bc.ID, props);
            if (col.FirstOrDefault(c => string.Compare(c.GlobalID, DocGlobalID, ignoreCase: true) == 0) != null)
                return true;

            return false;
        }

        public bool IsDocumentOutdatedInPackage(string DocGlobalID)
        {
            List<string> props = new List<string>();
            // Same lookup as IsDocumentInPackage; the checks below then decide whether the copy in
            // the package is stale.
            var doc = _services.CollectionsService.GetCollectionDocuments(_repositoryName, _bc.ID, props)
                .FirstOrDefault(c => string.Compare(c.GlobalID, DocGlobalID, ignoreCase: true) == 0);
            if (doc == null)
                return false;
            // A document that was never exported counts as not outdated.
            if (doc.LastExported == null)
                return false;
            // Example: modified at 10:05 and last exported at 10:00 gives true; equal times give
            // false.
            if (doc.ModificationDate <= doc.LastExported)
                return false;
            return true;
        }

        public int AddDocument(string meridianDocumentID)
        {
            // Returns the service's integer result unchanged.
            return _services.CollectionsService.AddDocumentToCollection(_repositoryName, _bc.ID, meridianDocumentID);
        }

        public void RemoveDocument(string meridianDocumentID)
        {
            _services.CollectionsService.RemoveDocumentFromCollection(_repositoryName, _bc.ID, meridianDocumentID);
        }

        public void Send()
        {
            // Send, Close, Abort and Reopen each set a package state on the server directly; none
            // of them touches _bc, so Status on this object keeps its old value until the
            // collection is fetched again.
            _services.ExportPackageService.UpdatePackageState(_repositoryName, _bc.ID, StaticCollectionStatus.Exported);
        }

        public void Close()
        {
            _services.ExportPackageService.UpdatePackageState(_repositoryName, _bc.ID, StaticCollectionStatus.Preparing);
        }

        public void Abort()
        {
            _services.ExportPackageService.UpdatePackageState(_repositoryName, _bc.ID, StaticCollectionStatus.Aborted);
        }

        public void Reopen()
        {
            _services.ExportPackageService.UpdatePackageState(_repositoryName, _bc.ID, StaticCollectionStatus.Open);
        }

        public DateTime Created
        {
            get
            {
                return _bc.Created;
            }
        }

        public string Owner
        {
            get
            {
                // Reads the owner's Name, so the loaded collection must carry an Owner.
                return _bc.Owner.Name;
            }
        }

        public bool Shared
        {
            get
            {
                return _bc.Shared;
            }
            set
            {
                _bc.Shared = value;
            }
        }

        public int ProjectID
        {
            get
            {
                return _bc.ProjectID;
            }
            set
            {
                _bc.ProjectID = value;
            }
        }

        public string ProjectName
        {
            get
            {
                return _bc.ProjectName;
            }
            set
            {
                _bc.ProjectName = value;
            }
        }

        public string PortalURL
        {
            get
            {
                return _bc.PortalURL;
            }
        }
    }


    /// <summary>
    /// Data holder for the export jobs returned by GetExportJobs.
    /// </summary>
    [ComVisible(true)]
    [Guid("38979387-5A0A-4C3D-8711-3501D95C48D2")]
    [ClassInterface(ClassInterfaceType.None)]
    [ProgId("BCPublisher.Job")]
    public class BcEsJob : MeridianAPI._IBcEsJob
    {
        public string Name { get; set; }
        public string DisplayName { get; set; }
    }

}
