/*
 * Adds a publish command to documents in the vault client and queues the current document for
 * publishing. The constructor builds the command. Its Load handler shows the command only when
 * Utils.CanPublishDocument allows it. Its Execute handler picks a job and target, appends the
 * document to a stored batch and submits that batch. In a multi-document batch operation, the
 * three internal properties keep the chosen job, target and feedback property in the operation's
 * arguments, so later items reuse them without a prompt and only the last item submits. The
 * register and unregister handlers attach or detach the extension for the application class and
 * for every document type except two excluded names.
 */
using System;
using System.ComponentModel;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.Publisher.MeridianUI.DialogForms;
using FenveTor.Publisher.MeridianUI.Forms;
using FenveTor.Publisher.MeridianUI.Properties;

namespace FenveTor.Publisher.MeridianUI
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public class PublishDocumentExtensionComposer : BCExtension
    {
        /// <summary>
        /// Keys in the batch operation's argument dictionary; they carry the user's choice from one
        /// batch item to the next.
        /// </summary>
        private const string BatchArgument_JobId = "Publisher.JobId";
        private const string BatchArgument_TargetId = "Publisher.TargetId";
        private const string BatchArgument_FeedbackProperty = "Publisher.FeedbackProperty";
        /// <summary>
        /// Name under which the pending publish batch is loaded and saved, so all items of one
        /// batch operation collect in the same batch.
        /// </summary>
        private const string BatchName = "Publisher.Batch";

        private System.ComponentModel.IContainer components;

        public PublishDocumentExtensionComposer()
        {
            InitializeComponent();

            BCExtensionCommand publishCommand = new BCExtensionCommand(PublisherMeridianUIResources.PublishCommand_Caption);
            publishCommand.Execute += this.PublishCommand_Execute;
            publishCommand.Load += this.PublishCommand_Load;
            
            this.Commands.Add(publishCommand);
        }

        internal string BatchPublishJobName
        {
            // With no batch operation the ?. chain yields null, and Convert.ToString turns that
            // into an empty string, which Execute reads as "no job chosen yet".
            get { return Convert.ToString(ExtensionHost.BatchOperation?.Arguments[BatchArgument_JobId]); }
            set
            {
                // Outside a batch operation there is nowhere to keep the value, so the assignment
                // is dropped.
                if (ExtensionHost.BatchOperation != null)
                {
                    ExtensionHost.BatchOperation.Arguments[BatchArgument_JobId] = value;
                }
            }
        }

        internal uint? BatchPublishTargetId
        {
            // Convert.ToUInt32 maps null to 0, so this returns 0 rather than null when nothing is
            // stored; 0 is also the target index used when a job has a single target.
            get{ return Convert.ToUInt32(ExtensionHost.BatchOperation?.Arguments[BatchArgument_TargetId]); }
            set
            {
                if (ExtensionHost.BatchOperation != null)
                {
                    ExtensionHost.BatchOperation.Arguments[BatchArgument_TargetId] = value;
                }
            }
        }

        internal string BatchFeedbackProperty
        {
            get { return Convert.ToString(ExtensionHost.BatchOperation?.Arguments[BatchArgument_FeedbackProperty]); }
            set
            {
                if (ExtensionHost.BatchOperation != null)
                {
                    ExtensionHost.BatchOperation.Arguments[BatchArgument_FeedbackProperty] = value;
                }
            }
        }

        void PublishCommand_Load(object sender, CommandEventArgs e)
        {
            BCExtensionCommandItem cmd = (BCExtensionCommandItem)sender;
            // The command is hidden, not disabled, for anything Utils.CanPublishDocument rejects;
            // the as-cast passes null when the current object isn't a BCDocument.
            cmd.Visible = Utils.CanPublishDocument(ExtensionHost.CurrentObject as BCDocument, ExtensionHost.ScriptObjects, true, true, false); ;
        }

        void PublishCommand_Execute(object sender, CommandEventArgs e)
        {
            // These reads sit outside the try, so a failure while loading settings or casting the
            // current object escapes without the error box.
            Settings settings = Settings.Load(this.ExtensionHost.ScriptObjects);
            BCDocument doc = (BCDocument)this.ExtensionHost.CurrentObject;
            BCSBatchOperation batch = ExtensionHost.BatchOperation;
            // These values come from an earlier item of the same batch operation; an empty job ID
            // means none has been chosen.
            String jobId = BatchPublishJobName;
            uint? targetId = BatchPublishTargetId;
            String feedbackPropertyName = BatchFeedbackProperty;

            try
            {
                // A job is chosen only inside a batch operation that has no stored job yet.
                // Outside a batch operation jobId is empty, so neither this block nor the publish
                // block below runs.
                if (batch != null && string.IsNullOrEmpty(jobId))
                {
                    //
                    //We need to get the name of the default publishing jobs
                    //
                    bool applyForAllBatches = true;
                    PublishingRoute route = null;
                    PublishingConfiguration job = null;
                    PublishingConfiguration[] publishingJobs = Utils.GetPublishingJobs(settings, ExtensionHost.Repository);

                    // No jobs at all, or a first job without targets, is an error that the catch
                    // below reports.
                    if (publishingJobs.Length == 0 || publishingJobs[0].TargetSystems.Count == 0)
                    {
                        throw new InvalidOperationException(PublisherMeridianUIResources.InvalidOperation_PublishingJobsNotFound);
                    }
                    else if (publishingJobs.Length == 1 && publishingJobs[0].TargetSystems.Count == 1)
                    {
                        job = publishingJobs[0];
                        route = new PublishingRoute(){ JobId = job.Name, TargetId = 0};
                    }
                    else
                    {
                        String machineName = Utils.GetCorrectMachineName(ExtensionHost.Repository.AMServer.Address);
                        String vaultName = ExtensionHost.Repository.DataStoreName;

                        using (OpenJobDialog openJob = new OpenJobDialog(publishingJobs, machineName, vaultName))
                        {
                            openJob.ApplyForAll = applyForAllBatches;
                            // The apply-to-all choice only matters when the batch operation holds
                            // more than one document.
                            openJob.BatchProcessing = batch.BatchSize > 1;
                            
                            openJob.Caption = string.Format(PublisherMeridianUIResources.OpenJobDialog_Caption, doc.DisplayName);

                            var dialogResult = openJob.ShowDialog(ExtensionHost);
                            // Example: with BatchSize 3 and the box ticked this is true; with
                            // BatchSize 1 it is false whatever the box says.
                            applyForAllBatches = openJob.BatchProcessing && openJob.ApplyForAll;
                            if (dialogResult == System.Windows.Forms.DialogResult.OK)
                            {
                                route = openJob.Route;
                                job = openJob.Job;
                            }
                            else
                            {
                                // Cancelling with apply-to-all aborts the remaining items;
                                // otherwise only this document is skipped and the next item
                                // prompts again.
                                if (applyForAllBatches)
                                {
                                    batch.Abort();
                                }
                                return;
                            }
                        }
                    }

                    jobId = route.JobId;
                    targetId = route.TargetId;
                    // The feedback property comes from the chosen job's common settings, not from
                    // the route.
                    feedbackPropertyName = job.CommonJobSettings.FeedbackPropertyName;

                    // Storing the choice gives later items a non-empty job ID, so they skip the
                    // prompt. The single-job path also leaves applyForAllBatches true.
                    if (applyForAllBatches)
                    {
                        BatchPublishJobName = jobId;
                        BatchFeedbackProperty= feedbackPropertyName;
                        BatchPublishTargetId = targetId;
                    }
                }

                if (!string.IsNullOrEmpty(jobId))
                {
                    //
                    //Let us publish
                    //

                    Batch b = Batch.Load(this.ExtensionHost.Services, BatchName, false);
                    // When nothing is stored under BatchName, the header is filled here; otherwise
                    // the loaded header is kept and only a document is added.
                    if (b == null)
                    {
                        b = new Batch(BatchName);
                        b.JobId = jobId;
                        b.VaultDataStoreName = this.ExtensionHost.Repository.DataStoreName;
                        b.VaultAddress = Utils.GetCorrectMachineName(this.ExtensionHost.Repository.AMServer.Address);
                        b.UserName = Utils.GetRequestUserName(settings, null);
                    }

                    // The document is added at its current version and routed to the chosen
                    // target. The batch is saved after each item so the next item can load it.
                    BatchDocument bd = Utils.CreateBatchDocument(this.ExtensionHost.Repository, this.ExtensionHost.ScriptObjects, doc.ID, doc.Versionable.VersionID, null, null, null, false, true, targetId);
                    b.Documents.Add(bd);
                    b.Save(this.ExtensionHost.Services);

                    //
                    //Submit the batch to be processes
                    //
                    if ((batch != null && batch.IsLastInBatch) || batch == null)
                    {
                        // Submission happens when there is no batch operation or this is its last
                        // item; earlier items only save.
                        Utils.SubmitBatch(this.ExtensionHost.Services, b);
                    }
                }
            }
            catch(Exception ex)
            {
                // The message names the document path, the configured server address and the
                // exception text, and the box is titled with the extension's DisplayName.
                string exception = string.Format(PublisherMeridianUIResources.PublishFailed, doc.Path, settings.ServerAddress, ex.Message);
                System.Windows.Forms.MessageBox.Show(this.ExtensionHost, exception, DisplayName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        void PublishDocumentExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
        {
            // Registers under the AMDocument type ID on the application class, then on each
            // document type except the two names below.
            e.ExtensionRef.TypeID = "AMDocument";
            AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.Application);

            foreach (BCDocumentType documentType in e.Environment.DocumentTypes)
            {
                // This exclusion list must match the one in the unregister handler, so every type
                // attached here is detached there.
                if (!(string.Equals(documentType.Name, "_HybridPartDocument", StringComparison.OrdinalIgnoreCase) ||
                    string.Equals(documentType.Name, "_EmergencyDocument_68A072001F47417984E4198BBC3F020B", StringComparison.OrdinalIgnoreCase))
                    )
                {
                    AddExtensionToDocumentType(e.Environment, e.ExtensionRef, documentType);
                }
            }
        }

        void PublishDocumentExtensionComposer_ExtensionUnregister(object sender, ExtensionRegisterEventArgs e)
        {
            // Mirrors the register handler step for step.
            RemoveExtensionFromClass(e.Environment, e.ExtensionRef, ObjectKind.Application);

            foreach (BCDocumentType documentType in e.Environment.DocumentTypes)
            {
                if (!(string.Equals(documentType.Name, "_HybridPartDocument", StringComparison.OrdinalIgnoreCase) ||
                    string.Equals(documentType.Name, "_EmergencyDocument_68A072001F47417984E4198BBC3F020B", StringComparison.OrdinalIgnoreCase))
                    )
                {
                    RemoveExtensionFromDocumentType(e.Environment, e.ExtensionRef, documentType);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container when present, then lets the base class release its
            // own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Wires the register and unregister handlers; DisplayName also titles the publish error
        /// box.
        /// </summary>
        private void InitializeComponent()
        {
            this.DisplayName = "SymeTix.MeridianUI.Document";
            this.ExtensionRegister += new EventHandler<ExtensionRegisterEventArgs>(this.PublishDocumentExtensionComposer_ExtensionRegister);
            this.ExtensionUnregister += new EventHandler<ExtensionRegisterEventArgs>(this.PublishDocumentExtensionComposer_ExtensionUnregister);
        }
    }
}
