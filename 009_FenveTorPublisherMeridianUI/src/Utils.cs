/*
 * Checks whether repository documents may be published, builds queue entries for them, and submits
 * them to a remote publishing service, which is reached through ServiceHelper using the server
 * address and credentials from Settings. Documents arrive either as repository objects turned into
 * BatchDocument entries or as raw COM objects added to a named Batch. SubmitBatch then resolves
 * the job's target systems, enqueues one request per target, and writes failure text back into a
 * feedback property on each document. Other helpers query the service for active jobs tied to this
 * repository's server and data store, rendition capabilities and explorer views, or resolve
 * document IDs, user names and COM services.
 */
namespace FenveTor.Publisher.MeridianUI
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Diagnostics;
    using System.Linq;
    using System.Security.Principal;
    using System.Text;
    using FenveTor.EnterpriseService.Client;
    using FenveTor.EnterpriseService.Contracts;
    using FenveTor.EnterpriseService.Contracts.DataContracts;
    using FenveTor.EnterpriseService.Contracts.DataContracts.ExplorerSettings;
    using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
    using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions;
    using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions.LookUpList;
    using FenveTor.InnoCielo.Interop.AMAutoEx;
    using FenveTor.InnoCielo.Interop.AMEdm;
    using FenveTor.InnoCielo.Interop.AMEdmUI;
    using FenveTor.InnoCielo.Interop.AMOm;
    using FenveTor.InnoCielo.Interop.AMUI;
    using FenveTor.InnoCielo.Meridian;
    using FenveTor.InnoCielo.Meridian.Client;
    using FenveTor.InnoCielo.Meridian.Scripting;
    using FenveTor.InnoCielo.Meridian.Server;
    using FenveTor.Publisher.MeridianUI.Properties;

    internal static class Utils
    {
        /// <summary>
        /// Longest value SavePropertyValue writes; longer values are cut to their first 250
        /// characters.
        /// </summary>
        public const int MaxPropertyLength = 250;

        /// <summary>
        /// Runs its checks in a fixed order: document present and not one of two excluded type
        /// names, publish privilege, editability, then work-package state. The first failing check
        /// either throws a specific exception (throwIfNot) or returns false. With preventEditable,
        /// a document that CanEditDocument accepts is refused. The final result is true only when
        /// the repository has no current work package and the document reports
        /// InCurrentWorkPackage.
        /// </summary>
        public static bool CanPublishDocument(
            BCDocument document,
            BCSMetadata metadata,
            bool preventEditable,
            bool checkPrivilege,
            bool throwIfNot)
        {
            // Check for null document.
            var trueCondition = document != null;

            // A null document skips the type-name test and stays false, so the code below never
            // dereferences it.
            if (trueCondition)
            {
                // Check for hybrid part document and emergency document.
                if (string.Equals(document.DocumentTypeName, "_HybridPartDocument", StringComparison.OrdinalIgnoreCase) ||
                    string.Equals(document.DocumentTypeName, "_EmergencyDocument_68A072001F47417984E4198BBC3F020B", StringComparison.OrdinalIgnoreCase))
                {
                    trueCondition = false;
                }
            }

            if (!trueCondition && throwIfNot)
            {
                throw new InvalidOperationException(PublisherMeridianUIResources.InvalidOperation_CurrentIsNotDocument);
            }

            if (!trueCondition)
            {
                return false;
            }

            // Check publish document privilege.
            if (checkPrivilege)
            {
                // Privilege is checked against this document specifically, and metadata is only
                // used when checkPrivilege is set.
                trueCondition = metadata.User.HasPrivilege("PublishDocument", document);

                if (!trueCondition && throwIfNot)
                {
                    throw new UnauthorizedAccessException(string.Format(
                        PublisherMeridianUIResources.UnauthorizedAccess_NoPublishPrivilege,
                        metadata.User.FullName,
                        PublisherMeridianUIResources.PublishDocumentPrivilege_DisplayName,
                        document.DisplayName));
                }

                if (!trueCondition)
                {
                    return false;
                }
            }

            // Check editable document if required.
            if (preventEditable)
            {
                // Inverted because an editable document is the one to reject here.
                trueCondition = !CanEditDocument(document);

                if (!trueCondition && throwIfNot)
                {
                    throw new InvalidOperationException(string.Format(
                        PublisherMeridianUIResources.InvalidOperation_EditableDocument,
                        document.DisplayName));
                }

                if (!trueCondition)
                {
                    return false;
                }
            }

            // Check for document in work package.
            trueCondition = document.Repository.CurrentWorkPackage == null && document.Versionable.InCurrentWorkPackage;

            // When this is the failing check and throwIfNot is set, the message names the work
            // package reported by the document.
            if (!trueCondition && throwIfNot)
            {
                throw new InvalidOperationException(string.Format(
                    PublisherMeridianUIResources.InvalidOperation_WorkAreaDocument,
                    document.DisplayName,
                    document.Versionable.WorkPackageName));
            }

            return trueCondition;
        }

        /// <summary>
        /// Writes one property on one document in its own repository session and commits it. Any
        /// exception, including a failed lookup or commit, is traced and swallowed, so callers
        /// reporting feedback are never interrupted by it.
        /// </summary>
        public static void SavePropertyValue(string vaultOrDataStoreName, string machineName, string documentId, string propertyName, string propertyValue)
        {
            try
            {
                // Null and empty values pass through unchanged; only values over MaxPropertyLength
                // are shortened.
                if (!string.IsNullOrEmpty(propertyValue) && propertyValue.Length > MaxPropertyLength)
                {
                    propertyValue = propertyValue.Substring(0, MaxPropertyLength);
                }

                using (var repository = new BCRepository(vaultOrDataStoreName, machineName))
                {
                    var fsObject = repository.GetFSObject(documentId);
                    repository.SavePropertyValue(fsObject, propertyName, propertyValue);
                    repository.Commit();
                }
            }
            catch (Exception exception)
            {
                Trace.WriteLine(
                    string.Format(
                        PublisherMeridianUIResources.UpdateFeedbackPropertyFailed,
                        propertyName,
                        exception.Message));
            }
        }

        public static List<QueueItem> SubmitBatch(BCServiceProvider services, Batch batch)
        {
            if (services == null)
            {
                throw new ArgumentNullException("services");
            }

            // Unwraps the client wrapper to the COM service provider and delegates to the overload
            // below.
            return SubmitBatch(services.UnderlyingObject.QueryInterface<DAMServiceProvider>(), batch);
        }

        /// <summary>
        /// Enqueues the batch's documents on the publishing service and returns the created queue
        /// items. With UpdateRendition the only target is the source repository itself; otherwise
        /// the targets come from the job configuration named by JobId. Per-batch duplicate flags
        /// override the settings when present.
        /// </summary>
        public static List<QueueItem> SubmitBatch(DAMServiceProvider services, Batch batch)
        {
            if (services == null)
            {
                throw new ArgumentNullException("services");
            }

            if (batch == null)
            {
                throw new ArgumentNullException("batch");
            }

            var items = new List<QueueItem>();
            // An empty batch returns an empty list before any settings load or service call, and
            // before Reset in the finally block, which this early return bypasses.
            if (!batch.Documents.Any())
            {
                // No documents to add in batch to enqueue.
                return items;
            }

            var settings = Settings.Load(Utils.GetMetadata(services));
            var processComments = new StringBuilder();

            var serviceHelper = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword);
            var preventDuplicate = batch.PreventDuplicate.HasValue ? batch.PreventDuplicate.Value : settings.PreventDuplicate;
            // The setting is inverted: FailOnDuplicate true means continueOnDuplicate false unless
            // the batch sets it.
            var continueOnDuplicate = batch.ContinueOnDuplicate.HasValue ? batch.ContinueOnDuplicate.Value : !settings.FailOnDuplicate;

            try
            {
                var meridian = Utils.GetSourceSystem(batch.VaultDataStoreName, batch.VaultAddress);
                var targets = new Collection<DmsSpecification>(new DmsSpecification[] { meridian });

                PublishingConfiguration config = null;

                // For a non-update job, we need the list of target systems.
                if (!batch.UpdateRendition)
                {
                    // A missing job raises ArgumentException, which still reaches the catch block
                    // below and is written to each document's feedback property.
                    config = serviceHelper.PublishingConfigurationService.GetPublishingConfigurationByName(batch.JobId, false);
                    if (config == null)
                    {
                        throw new ArgumentException(string.Format(PublisherMeridianUIResources.InvalidOperation_JobNotFound, batch.JobId));
                    }

                    // Prepare targets list.
                    targets = config.TargetSystems;
                }

                // Loop to create a queue item per target.
                for (var i = 0; i < targets.Count; i++)
                {
                    var targetSystem = targets[i];
                    var index = i;
                    // A document with no TargetId goes to every target; one with TargetId n goes
                    // only to the target at index n. Example with two targets: TargetId 1 goes to
                    // the second only, no TargetId goes to both.
                    var batchDocuments = batch.UpdateRendition
                                             ? batch.Documents
                                             : batch.Documents.Where(d => (d.TargetId.HasValue && d.TargetId.Value == index) || !d.TargetId.HasValue);

                    // A target that ends up with no documents is skipped and gets no enqueue call.
                    var batchDocument = batchDocuments.Select(d => d.Document).ToArray();

                    if (!batchDocument.Any())
                    {
                        continue;
                    }

                    var addedItems = serviceHelper.PublishingQueueService.EnqueueItems(batch.JobId, meridian, targetSystem, batchDocument, batch.UserName, preventDuplicate, continueOnDuplicate);
                    items.AddRange(addedItems);
                    foreach (var item in addedItems)
                    {
                        // Items with Id 0 carry comments from the service about entries that were
                        // not queued; these are gathered and thrown after submission when
                        // continueOnDuplicate is set.
                        if (item.Id == 0)
                        {
                            processComments.AppendLine(item.ProcessComments);
                        }
                    }
                }

                // Check for any document whose target id is outside the configured target list.
                var batchInvalidDocuments = batch.Documents.Where(d => d.TargetId.HasValue && d.TargetId.Value >= targets.Count).Distinct().ToArray();
                if (batchInvalidDocuments.Any())
                {
                    var jobDisplayName = config == null ? batch.JobId : config.DisplayName;
                    var jobId = config == null ? batch.JobId : config.Name;
                    var targetRoutes = batchInvalidDocuments.Select(d => new PublishingRoute(jobId, jobDisplayName, null, d.TargetId).ToString());
                    throw new InvalidOperationException(string.Format(PublisherMeridianUIResources.InvalidOperation_JobTargetNotFound, string.Join(",", targetRoutes.ToArray())));
                }
            }
            catch (Exception x)
            {
                // On any failure each document in the batch gets the failure text, built with the
                // current UTC time and the message, in the feedback property; the exception is
                // then rethrown unchanged.
                if (!string.IsNullOrEmpty(batch.FeedbackProperty))
                {
                    foreach (var batchDocument in batch.Documents)
                    {
                        Utils.SavePropertyValue(batch.VaultDataStoreName, batch.VaultAddress, batchDocument.Document.Id, batch.FeedbackProperty, string.Format(PublisherMeridianUIResources.RegistrationFailed, DateTime.UtcNow, x.Message));
                    }
                }

                throw;
            }

            finally
            {
                // Runs on success and on failure, so the batch is reset even when submission
                // throws.
                batch.Reset(services);
            }

            // Reached only after the finally block, so the batch has already been reset when these
            // collected comments are thrown.
            if (continueOnDuplicate && processComments.Length > 0)
            {
                throw new InvalidOperationException(processComments.ToString());
            }

            return items;
        }

        /// <summary>
        /// Builds one BatchDocument from an ID, global ID or path, optionally moving to a named
        /// revision. It runs CanPublishDocument with throwIfNot set, so an unpublishable document
        /// causes an exception instead of a return value. Optional properties are copied into the
        /// queue document as name/value pairs.
        /// </summary>
        public static BatchDocument CreateBatchDocument(
            BCRepository repository,
            BCSMetadata metadata,
            string documentIdOrPath,
            string revisionId = null,
            string publishOptions = null,
            string renderOptions = null,
            IDictionary<string, object> properties = null,
            bool preventEditable = false,
            bool checkPrivilege = true,
            uint? targetId = null)
        {
            if (repository == null)
            {
                throw new ArgumentNullException("repository");
            }

            if (metadata == null)
            {
                throw new ArgumentNullException("metadata");
            }

            if (string.IsNullOrEmpty(documentIdOrPath))
            {
                throw new ArgumentNullException("documentIdOrPath");
            }

            var documentId = Utils.GetDocumentId(repository, documentIdOrPath);
            BCDocument document;
            using (document = (BCDocument)repository.GetFSObject(documentId))
            {
                // The revision is switched only when it differs, ignoring case, from the version
                // already loaded.
                if (!string.IsNullOrEmpty(revisionId) && !string.Equals(document.Versionable.VersionID, revisionId, StringComparison.OrdinalIgnoreCase))
                {
                    document = document.Versionable.Versions[revisionId];
                }

                Utils.CanPublishDocument(document, metadata, preventEditable, checkPrivilege, true);

                var index = document.Path.IndexOf('\\');
                // A path that starts with a backslash loses that single character; any other path
                // is kept as is. Example: "\Folder\a.dwg" becomes "Folder\a.dwg".
                var path = (index != 0) ? document.Path : document.Path.Substring(index + 1);

                var item = new QueueDocument()
                {
                    Id = documentId,
                    Path = path,
                    Revision = document.Versionable.VersionNr,
                    RevisionId = document.Versionable.VersionID,
                    PublishOptions = publishOptions,
                    RenderOptions = renderOptions
                };

                if (properties != null)
                {
                    foreach (var propertyName in properties.Keys)
                    {
                        item.Properties.Add(new QueueItemProperty() {Name = propertyName, Value = properties[propertyName]});
                    }
                }

                // targetId decides which job targets receive this document in SubmitBatch; null
                // means all of them.
                return new BatchDocument() { Document = item, TargetId = targetId }; 
            }
        }

        /// <summary>
        /// Returns true only for the four listed workflow states; every other status counts as not
        /// editable.
        /// </summary>
        public static bool CanEditDocument(BCDocument document)
        {
            switch (document.Workflow.Status)
            {
                case DocumentWorkflowFlags.NotUnderWorkflow:
                case DocumentWorkflowFlags.Released:
                case DocumentWorkflowFlags.InReview:
                case DocumentWorkflowFlags.NotUnderWorkflowAndReleased:
                    return true;

                default:
                    return false;
            }
        }

        /// <summary>
        /// Selects active jobs with PublishDocumentsToTargets or RenditionMerge behavior for this
        /// repository.
        /// </summary>
        public static PublishingConfiguration[] GetPublishingJobs(Settings settings, BCRepository repository)
        {
            return Utils.GetMeridianJobs(settings, repository, false, false);
        }

        /// <summary>
        /// Same lookup narrowed to active RenditionMerge jobs, also filtered by Meridian as the
        /// second system type.
        /// </summary>
        public static PublishingConfiguration[] GetRenditionJobs(Settings settings, BCRepository repository)
        {
            return Utils.GetMeridianJobs(settings, repository, true, false);
        }

        /// <summary>
        /// Selects active UpdateContent jobs for this repository.
        /// </summary>
        public static PublishingConfiguration[] GetUpdateContentJobs(Settings settings, BCRepository repository)
        {
            return Utils.GetMeridianJobs(settings, repository, false, true);
        }
        /// <summary>
        /// Returns its input unchanged; every server address used for matching and source systems
        /// in this class passes through it.
        /// </summary>
        internal static string GetCorrectMachineName(string NameFromServer)
        {
            
            return NameFromServer;
        }
 
        /// <summary>
        /// Asks the service for Meridian-sourced configurations, then keeps active jobs whose
        /// behavior matches the requested kind and whose source systems include this repository. A
        /// source matches when its server equals either the raw or the processed server address,
        /// and its data store equals the repository's, ignoring case.
        /// </summary>
        private static PublishingConfiguration[] GetMeridianJobs(Settings settings, BCRepository repository, bool includeRenditionJobsOnly, bool includeUpdateJobsOnly)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            if (repository == null)
            {
                throw new ArgumentNullException("repository");
            }

            var list = new List<PublishingConfiguration>();

            var serviceHelper = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword);
            // The second system type is set only for rendition lookups; for the other kinds it is
            // null.
            var items = serviceHelper.PublishingConfigurationService.GetConfigurationsBySystemType(DmsCategory.Meridian, includeRenditionJobsOnly ? DmsCategory.Meridian : (DmsCategory?)null, string.Empty, string.Empty);

            var dataStoreName = repository.DataStoreName;
            var machineNameFromServer = repository.AMServer.Address;
            var machineName = GetCorrectMachineName(machineNameFromServer);

            foreach (var item in items)
            {
                // Filter for update jobs.
                if (includeUpdateJobsOnly)
                {
                    if (!item.IsActive)
                    {
                        continue;
                    }

                    // Update lookups keep only UpdateContent jobs and ignore
                    // includeRenditionJobsOnly.
                    if (item.Behavior != PublishBehavior.UpdateContent)
                    {
                        continue;
                    }
                }
                else
                {
                    if (!item.IsActive)
                    {
                        continue;
                    }

                    // Publishing and rendition lookups both accept these two behaviors here; the
                    // rendition-only narrowing comes later.
                    if ((item.Behavior != PublishBehavior.PublishDocumentsToTargets) && (item.Behavior != PublishBehavior.RenditionMerge))
                    {
                        continue;
                    }
                }

                // Filter for job source system.
                if (item.SourceSystems.OfType<MeridianSpecification>().FirstOrDefault(dms => (MachineName.IsSameMachine(dms.Server, machineName, true) || MachineName.IsSameMachine(dms.Server, machineNameFromServer, true)) && string.Equals(dms.DataStore, dataStoreName, StringComparison.OrdinalIgnoreCase)) != null)
                {
                    // Normal jobs, update jobs only.
                    if (includeUpdateJobsOnly)
                    {
                        list.Add(item);
                    }

                    // Include rendition or non-rendition jobs only.
                    else if (!includeRenditionJobsOnly || item.Behavior == PublishBehavior.RenditionMerge)
                    {
                        list.Add(item);
                    }
                }
            }

            return list.ToArray();
        }

        /// <summary>
        /// Looks for configurations from this repository's source system, by its generated name, to
        /// the other system type, and returns the first with RenditionCascade behavior, or null
        /// when there is none.
        /// </summary>
        public static PublishingConfiguration GetMasterManagementJob(Settings settings, BCRepository repository)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            if (repository == null)
            {
                throw new ArgumentNullException("repository");
            }

            var sourceSystem = Utils.GetSourceSystem(repository);
            var serviceHelper = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword);
            var items = serviceHelper.PublishingConfigurationService.GetConfigurationsBySystemType(DmsCategory.GarveTia, DmsCategory.Meridian, string.Empty, sourceSystem.Name);
            foreach (var item in items)
            {
                if (item.Behavior == PublishBehavior.RenditionCascade)
                {
                    return item;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns null when the service reports no render capabilities. Otherwise it prefers the
        /// entry on the given machine that has a lookup-list engine, falls back to the first entry,
        /// and returns that entry's first lookup-list engine, which is null if the fallback has
        /// none.
        /// </summary>
        public static LookUpListCapability GetLookUpListCapability(Settings settings, string machineName)
        {
            var capabilities = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword).RenditionService.GetRenderCapabilities();
            if (!capabilities.Any())
            {
                return null;
            }

            var cluster = capabilities.FirstOrDefault(c => MachineName.IsSameMachine(c.MachineName, machineName, true) && c.Engines.Any(ec => ec is LookUpListCapability)) ?? capabilities[0];
            return cluster.Engines.OfType<LookUpListCapability>().FirstOrDefault();
        }

        /// <summary>
        /// Name is filled from ToString of a second specification with the same data store and
        /// server, so the name is derived from those two values.
        /// </summary>
        public static MeridianSpecification GetSourceSystem(string dataStoreName, string machineName)
        {
            return new MeridianSpecification() { DataStore = dataStoreName, Server = machineName, Name = new MeridianSpecification() {DataStore = dataStoreName, Server = machineName}.ToString() };
        }

        /// <summary>
        /// Same construction, taking data store and server address from an open repository.
        /// </summary>
        public static MeridianSpecification GetSourceSystem(BCRepository repository)
        {
            return new MeridianSpecification() { DataStore = repository.DataStoreName, Server = GetCorrectMachineName(repository.AMServer.Address), Name = new MeridianSpecification() { DataStore = repository.DataStoreName, Server = GetCorrectMachineName(repository.AMServer.Address) }.ToString() };
        }

        /// <summary>
        /// Returns production views whose ViewId starts with "DOC_", a case-sensitive match. A null
        /// or empty repositoryName keeps matching views of every repository; otherwise the
        /// repository name must match ignoring case.
        /// </summary>
        public static List<ExplorerRepositoryView> GetExplorerDocumentViews(Settings settings, string repositoryName)
        {
            var list = new List<ExplorerRepositoryView>();
            var views = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword).ExplorerConfigurationService.GetAllProductionViews();
            foreach (var view in views)
            {
                if (string.IsNullOrEmpty(repositoryName) || string.Equals(view.RepositoryName, repositoryName, StringComparison.OrdinalIgnoreCase))
                {
                    if (view.ViewId.StartsWith("DOC_"))
                    {
                        list.Add(view);
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Returns false only when a parent project is read successfully and is not null; if
        /// reading the parent throws, the project is treated as top-most.
        /// </summary>
        public static bool IsTopMostProject(BCProject bcProject)
        {
            try
            {
                if (bcProject.ParentProject != null)
                {
                    return false;
                }
            }
            catch
            {
            }

            return true;
        }

        /// <summary>
        /// Adds one COM document to the batch stored under szBatchDataName. If that batch exists,
        /// the document is appended and the batch is saved for later submission. If not, a new
        /// batch is created from settings for the job type and submitted at once with just this
        /// document. Vault name, server address and requesting user are set on the batch each time.
        /// </summary>
        public static void AddDocumentToQueue(object document, object services, string szBatchDataName, JobType eJobType, string options = null)
        {
            using (var tracer = new ComTracer())
            {
                // The raw COM arguments are wrapped with the tracer; the wrappers stay valid only
                // inside this using block.
                var amDoc = (IAMDocument)ComInterceptor.GetWrapper(document, typeof(IAMDocument), tracer, true);
                var amServices = (DAMServiceProvider)ComInterceptor.GetWrapper(services, typeof(DAMServiceProvider), tracer, true);
                var amVersionable = amDoc.QueryInterface<IAMVersionable>();
                var amDocRep = amDoc.Repository.QueryInterface<IAMDocumentRepository10>();
                var amSection = amDocRep.QueryInterface<IPersistAMSection>().AMSection;

                var amDataStore = amSection.DataStore;

                //here we need just Document ID and Path
                var i = amDoc.Path.IndexOf('\\');
                // Same leading-backslash trimming as CreateBatchDocument, so both paths store
                // paths in the same form.
                var path = (i != 0) ? amDoc.Path : amDoc.Path.Substring(i + 1);

                Batch batch = Batch.Load(amServices, szBatchDataName, false);
                bool isNew = batch == null;

                if (isNew)
                {
                    batch = CreateRenditionBatchFromSettings(amServices, szBatchDataName, eJobType);
                }

                batch.VaultDataStoreName = amDataStore.Name;
                batch.VaultAddress = GetCorrectMachineName(amDocRep.AMServer.Address);

                // Failure to read the security context is ignored; the repository user below then
                // fills in the name.
                try
                {
                    string userName; string userDomain;
                    amSection.QueryInterface<IAMSecurityContext3>().GetUserAndDomainName(out userName, out userDomain);
                    if (!string.IsNullOrEmpty(userDomain))
                    {
                        batch.UserName = userDomain + "\\" + userName;
                    }
                    else
                    {
                        batch.UserName = userName;
                    }
                }
                catch
                {
                }

                // Also covers an existing batch whose user name was left empty.
                if (string.IsNullOrEmpty(batch.UserName))
                {
                    batch.UserName = amDocRep.User;
                }

                var documentItem = new QueueDocument()
                {
                    Id = amDoc.ID,
                    Path = path,
                    RevisionId = amVersionable.VersionID,
                    Revision = amVersionable.VersionNr,
                    RenderOptions = options
                };

                var wrapper = new BatchDocument() { Document = documentItem };

                batch.Documents.Add(wrapper);
                // New batches are submitted immediately, which also resets them in SubmitBatch;
                // existing ones are only saved.
                if (!isNew)
                {
                    batch.Save(amServices);
                }
                else
                {
                    SubmitBatch(amServices, batch);
                }
            }
        }

     
        /// <summary>
        /// Maps the job type to the job name configured in settings and its matching error text. A
        /// type outside the four cases leaves both null, so the empty-job check throws. The job
        /// must also exist on the publishing service. The batch is marked UpdateRendition, so
        /// SubmitBatch sends it back to the source system instead of the job's targets.
        /// </summary>
        public static Batch CreateRenditionBatchFromSettings(DAMServiceProvider amServices, string szBatchDataName, JobType eType)
        {
            Settings settings = Settings.Load(Utils.GetMetadata(amServices));

            string job = null, message = null;
            switch (eType)
            {
                case JobType.Rendition:     job = settings.RenditionJob;    message = PublisherMeridianUIResources.InvalidOperation_RenditionJobNotConfigured; break;
                case JobType.UpdateRefs:    job = settings.UpdateRefsJob;   message = PublisherMeridianUIResources.InvalidOperation_UpdateRefsJobNotConfigured; break;
                case JobType.UpdateTBFromDoc: job = settings.UpdateFromDocJob;   message = PublisherMeridianUIResources.InvalidOperation_UpdateTbFromJobNotConfigured; break;
                case JobType.UpdateTBToDoc: job = settings.UpdateToDocJob; message = PublisherMeridianUIResources.InvalidOperation_UpdateTbToJobNotConfigured; break;
            }

            if (string.IsNullOrEmpty(job))
            {
                throw new InvalidOperationException(message);
            }

            var serviceHelper = new ServiceHelper(settings.ServerAddress, settings.UserName, settings.UnsafeUserPassword);
            if (serviceHelper.PublishingConfigurationService.GetPublishingConfigurationByName(job, false) == null)
            {
                throw new ArgumentException(string.Format(PublisherMeridianUIResources.InvalidOperation_JobNotFound, job));
            }

            return new Batch(szBatchDataName) { JobId = job, UserName = Utils.GetRequestUserName(settings), UpdateRendition = true };
        }


        /// <summary>
        /// Requests the metadata service by its interface GUID in braced format. An
        /// InvalidCastException from the provider is treated like a missing service and turned into
        /// an ArgumentException.
        /// </summary>
        public static IAEMetaData2 GetMetadata(DAMServiceProvider services)
        {
            if (services == null)
            {
                throw new ArgumentNullException("services");
            }

            var metadataServiceId = typeof(IAMMetaDataService).GUID.ToString("B");
            object service = null;
            try
            {
                service = services.get_Service(metadataServiceId);
            }
            catch (InvalidCastException)
            {
            }

            if (service == null)
            {
                throw new ArgumentException(PublisherMeridianUIResources.Argument_MetadataServiceNotFound, "services");
            }

            return service.QueryInterface<IAMMetaDataService>().MetaData.QueryInterface<IAEMetaData2>();
        }

        /// <summary>
        /// Precedence: null settings give null; an explicit requestUserName wins; with no
        /// configured user name or no Windows identity the configured value is returned; otherwise
        /// the current Windows account name is used.
        /// </summary>
        public static string GetRequestUserName(Settings settings, string requestUserName = null)
        {
            if (settings == null)
            {
                return null;
            }

            if (!string.IsNullOrEmpty(requestUserName))
            {
                return requestUserName;
            }

            var viewUser = WindowsIdentity.GetCurrent();
            if (string.IsNullOrEmpty(settings.UserName) || viewUser == null)
            {
                return settings.UserName;
            }

            return viewUser.Name;
        }

        /// <summary>
        /// Returns true whenever the provider call does not throw InvalidCastException. Because of
        /// the as-cast, an object that is not a T still returns true with service left null, so
        /// callers must check service as well.
        /// </summary>
        public static bool TryGetService<T>(DAMServiceProvider serviceProvider, Guid serviceId, out T service) where T : class
        {
            if (serviceProvider == null)
            {
                throw new ArgumentNullException("serviceProvider");
            }

            service = default(T);

            try
            {
                service = serviceProvider.get_Service(serviceId.ToString("B")) as T;
                return true;
            }
            catch (InvalidCastException)
            {
            }

            return false;
        }

        /// <summary>
        /// Resolves an ID or path in three steps: an existing object gives its ID; otherwise the
        /// value is tried as a global ID; if that throws a MeridianException, the input is returned
        /// as given.
        /// </summary>
        private static string GetDocumentId(BCRepository repository, string documentIdOrPath)
        {
            if (repository == null)
            {
                throw new ArgumentNullException("repository");
            }

            if (repository.FSObjectExists(documentIdOrPath))
            {
                using (var fsObject = repository.GetFSObject(documentIdOrPath))
                {
                    return fsObject.ID;
                }
            }
            
            try
            {
                return repository.GetDocumentIDWithGlobalID(documentIdOrPath);
            }
            catch (MeridianException)
            {
            }

            return documentIdOrPath;
        }

        /// <summary>
        /// Reads the remote server address and associated repository name from the repository's COM
        /// interfaces into the out parameters. It returns a ServiceHelper for that address with
        /// null user name and password.
        /// </summary>
        public static ServiceHelper RepositoryServiceHelper(BCRepository bcrep, out string hyperionServerAddress, out string associatedExplorerRepositoryName)
        {
            var repository = bcrep.UnderlyingObject as IAMDocumentRepository27;
            var amServer = repository.AMServer as IAMServer11;
            hyperionServerAddress = amServer.HyperionServerAddress;
            associatedExplorerRepositoryName = repository.AssociatedExplorerRepositoryName;
            return new ServiceHelper(hyperionServerAddress, null, null);
        }

        /// <summary>
        /// Returns the remote server address, or an empty string when reading it throws, including
        /// when either interface cast yields null.
        /// </summary>
        public static string GetHyperionServerAddress(BCRepository bcrep)
        {
            var hyperionServerAddress = "";
            try
            {
                var repository = bcrep.UnderlyingObject as IAMDocumentRepository27;
                var amServer = repository.AMServer as IAMServer11;
                hyperionServerAddress = amServer.HyperionServerAddress;
            }
            catch (MeridianException)
            {
            }
            catch (Exception)
            {
            }
            return hyperionServerAddress;
        }
    }
}
