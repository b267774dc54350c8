/*
 * Adds four commands to the host: import masters, request ownership, release ownership and delete
 * master documents. Each Execute handler works out its targets from the current object and builds
 * a new MasterManagementQueue from the host's repository, window handle and services. It runs one
 * queue operation and shows either the first result with a nonzero hr or any exception in an error
 * box titled with DisplayName. The Load handlers set each command's visibility, enabled state or
 * caption from the current object and its _DOCLOCKID property. The register and unregister
 * handlers attach or detach the extension for the Management and Project classes, every folder
 * type and each document type except two excluded internal names.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;

using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Design;

using System.Linq.Expressions;
using System.Linq;
using FenveTor.Publisher.MeridianUI.Properties;
using FenveTor.Publisher.MeridianAPI;
using FenveTor.Publisher.MeridianUI.DialogForms;
using static FenveTor.Publisher.MeridianUI.Utils;
using FenveTor.Publisher.MeridianUI.Integration;

namespace FenveTor.Publisher.MeridianUI.MasterManagement
{
    /// <summary>
    /// Composer for the master management commands. The constructor wires the commands and
    /// InitializeComponent wires registration, so the class needs no other setup before the host
    /// uses it.
    /// </summary>
    [ComVisible(false)]
    public class MasterManagementExtensionComposer : BCExtension
    {
        /// <summary>
        /// Key in the batch operation's argument collection that BatchPublishJobName reads and
        /// writes.
        /// </summary>
        private const string BatchArgument_JobId = "Publisher.JobId";
        /// <summary>
        /// Document type names matched case-insensitively against docType.Name; types with either
        /// name are skipped both when the extension is registered and when it is unregistered.
        /// </summary>
        public const string HYBRIDPART_DOCUMENTTYPE_INTERNALNAME = "_HybridPartDocument";
        public const string EMERGENCY_DOCUMENTTYPE_INTERNALNAME = "_EmergencyDocument_68A072001F47417984E4198BBC3F020B";
        /// <summary>
        /// Backing field for PublishingSettings; it stays null until the property is first read
        /// while ExtensionHost is set.
        /// </summary>
        private Settings _publishingSettings;
        /// <summary>
        /// Dispose disposes this container only when it is non-null; InitializeComponent here does
        /// not assign it.
        /// </summary>
        private IContainer components = null;

        #region Commands Handlers

        #region ImportMasters

        /// <summary>
        /// Import has two modes. With a project selected it passes the project's GlobalID, path,
        /// definition name and display name, and in that branch only an exception is reported to
        /// the user. With anything else it passes four nulls and reports the first failed result.
        /// </summary>
        private void OnMasterCommandExecute(object sender, CommandEventArgs e)
        {
            IBCUser currentUser = this.ExtensionHost.ScriptObjects.User;

            // Unlike the other Execute handlers, this one reads the target from the event
            // arguments rather than from ExtensionHost.CurrentObject.
            BCProject currentProject = e.CurrentObject as BCProject;

            if (currentProject != null)
            {
                try
                {
                    ((_IMasterManagementQueue)new MasterManagementQueue(ExtensionHost.Repository.UnderlyingObject, ExtensionHost.Handle.ToInt32(), ExtensionHost.Services.UnderlyingObject))
                        .ImportMasters(currentProject.GlobalID, currentProject.Path, currentProject.ProjectDefinition.Name, currentProject.ProjectDefinition.DisplayName);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ExtensionHost, ex.Message, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                try
                {
                    // FirstOrDefault returns the first result whose hr is nonzero, or null when
                    // every hr is zero. For example, results with hr 0, 0 and 5 report the third
                    // one's ErrorDescription, while an all-zero list shows nothing.
                    _IResult result = ((_IMasterManagementQueue)new MasterManagementQueue(
                        ExtensionHost.Repository.UnderlyingObject,
                        ExtensionHost.Handle.ToInt32(),
                        ExtensionHost.Services.UnderlyingObject
                    )).ImportMasters(null, null, null, null).FirstOrDefault(r => r.hr != 0);

                    if (result != null)
                    {
                        MessageBox.Show(ExtensionHost, result.ErrorDescription, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ExtensionHost, ex.Message, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        #endregion

        #region RequestOwnership

        /// <summary>
        /// Request ownership sends the selected GlobalIDs to DownloadMasters with the flag set to
        /// true. Only the first failing result is shown, so later failures in a folder selection
        /// are not reported.
        /// </summary>
        private void OnRequestOwnershipCommandExecute(object sender, CommandEventArgs e)
        {
            List<string> globalIDList = new List<string>();

            // Both casts read the same object, so at most one of them is non-null. A document is
            // checked first.
            BCDocument currentDocument = this.ExtensionHost.CurrentObject as BCDocument;
            BCFolder currentFolder = this.ExtensionHost.CurrentObject as BCFolder;

            if (currentDocument != null)
            {
                globalIDList.Add(currentDocument.GlobalID);
            }
            else if (currentFolder != null)
            {
                // For a folder, the IDs come from the elements returned for the subfolder and
                // document kinds, which are combined as flags. The folder's own GlobalID is not
                // added.
                foreach (BCFSObject fsObject in currentFolder.Elements(FSObjectKind.fsoSubFolder | FSObjectKind.fsoDocument))
                {
                    globalIDList.Add(fsObject.GlobalID);
                }
            }

            // If the current object is neither a document nor a folder, the call still runs, with
            // an empty ID array.
            try
            {
                _IResult result = ((_IMasterManagementQueue)new MasterManagementQueue(
                       ExtensionHost.Repository.UnderlyingObject,
                       ExtensionHost.Handle.ToInt32(),
                       ExtensionHost.Services.UnderlyingObject
                )).DownloadMasters(globalIDList.ToArray(), true).FirstOrDefault(r => r.hr != 0);

                if (result != null)
                {
                    MessageBox.Show(ExtensionHost, result.ErrorDescription, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ExtensionHost, ex.Message, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The command is always visible but starts disabled. A document enables it only when its
        /// lock id is exactly "$Master", a folder always enables it, and any other object leaves it
        /// disabled.
        /// </summary>
        private void OnRequestOwnershipCommandLoad(object sender, CommandEventArgs e)
        {
            BCExtensionCommand currentCommand = (BCExtensionCommand)sender;

            if (currentCommand != null)
            {
                currentCommand.Visible = true;
                currentCommand.Enabled = false;

                BCDocument currentDocument = e.CurrentObject as BCDocument;

                if (currentDocument != null)
                {
                    object oLockId = currentDocument.Repository.LoadPropertyValue(currentDocument, "AMDocumentPropertySet._DOCLOCKID");
                    // The value is compared as an object, so a null or non-string lock id gives
                    // false. A document whose lock id is "$Master" enables the command, and one
                    // whose lock id is empty does not.
                    currentCommand.Enabled = "$Master".Equals(oLockId);
                }
                else
                {
                    currentCommand.Enabled = (e.CurrentObject is BCFolder);
                }
            }
        }

        #endregion

        #region ReleaseOwnership

        /// <summary>
        /// Release ownership collects IDs exactly as request ownership does, then passes them to
        /// UploadMasters with the flag set to true.
        /// </summary>
        private void OnReleaseOwnershipCommandExecute(object sender, CommandEventArgs e)
        {
            List<string> globalIDList = new List<string>();

            BCDocument currentDocument = this.ExtensionHost.CurrentObject as BCDocument;
            BCFolder currentFolder = this.ExtensionHost.CurrentObject as BCFolder;

            if (currentDocument != null)
            {
                globalIDList.Add(currentDocument.GlobalID);
            }
            else if (currentFolder != null)
            {
                foreach (BCFSObject fsObject in currentFolder.Elements(FSObjectKind.fsoSubFolder | FSObjectKind.fsoDocument))
                {
                    globalIDList.Add(fsObject.GlobalID);
                }
            }

            try
            {
                _IResult result = ((_IMasterManagementQueue)new MasterManagementQueue(
                       ExtensionHost.Repository.UnderlyingObject,
                       ExtensionHost.Handle.ToInt32(),
                       ExtensionHost.Services.UnderlyingObject
                )).UploadMasters(globalIDList.ToArray(), true).FirstOrDefault(r => r.hr != 0);

                if (result != null)
                {
                    MessageBox.Show(ExtensionHost, result.ErrorDescription, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ExtensionHost, ex.Message, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// This rule is the reverse of request ownership: a document enables release only when it
        /// has no lock id.
        /// </summary>
        private void OnReleaseOwnershipCommandLoad(object sender, CommandEventArgs e)
        {
            BCExtensionCommand currentCommand = (BCExtensionCommand)sender;

            if (currentCommand != null)
            {
                currentCommand.Visible = true;
                currentCommand.Enabled = false;

                BCDocument currentDocument = e.CurrentObject as BCDocument;

                if (currentDocument != null)
                {
                    // Because of the "as string" cast, a lock value that is not a string becomes
                    // null and counts as unlocked.
                    string oLockId = currentDocument.Repository.LoadPropertyValue(currentDocument, "AMDocumentPropertySet._DOCLOCKID") as string;
                    // For example, null or "" enables the command, while "$Master" or any other
                    // text disables it.
                    currentCommand.Enabled = string.IsNullOrEmpty(oLockId);
                }
                else
                {
                    currentCommand.Enabled = (e.CurrentObject is BCFolder);
                }
            }
        }

        #endregion

        #region DeleteMasterDocument

        /// <summary>
        /// Deletion uses the same ID collection as the ownership commands but calls
        /// DeleteMasterDocuments, which takes no flag.
        /// </summary>
        private void OnDeleteMasterDocumentsCommandExecute(object sender, CommandEventArgs e)
        {
            List<string> globalIDList = new List<string>();

            BCDocument currentDocument = this.ExtensionHost.CurrentObject as BCDocument;
            BCFolder currentFolder = this.ExtensionHost.CurrentObject as BCFolder;

            if (currentDocument != null)
            {
                globalIDList.Add(currentDocument.GlobalID);
            }
            else if (currentFolder != null)
            {
                foreach (BCFSObject fsObject in currentFolder.Elements(FSObjectKind.fsoSubFolder | FSObjectKind.fsoDocument))
                {
                    globalIDList.Add(fsObject.GlobalID);
                }
            }

            try
            {
                _IResult result = ((_IMasterManagementQueue)new MasterManagementQueue(
                       ExtensionHost.Repository.UnderlyingObject,
                       ExtensionHost.Handle.ToInt32(),
                       ExtensionHost.Services.UnderlyingObject
                )).DeleteMasterDocuments(globalIDList.ToArray()).FirstOrDefault(r => r.hr != 0);

                if (result != null)
                {
                    MessageBox.Show(ExtensionHost, result.ErrorDescription, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ExtensionHost, ex.Message, this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Enabled under the same rule as release ownership: an unlocked document or any folder.
        /// </summary>
        private void OnDeleteMasterDocumentsCommandLoad(object sender, CommandEventArgs e)
        {
            BCExtensionCommand currentCommand = (BCExtensionCommand)sender;

            if (currentCommand != null)
            {
                currentCommand.Visible = true;
                currentCommand.Enabled = false;

                BCDocument currentDocument = e.CurrentObject as BCDocument;

                if (currentDocument != null)
                {
                    string oLockId = currentDocument.Repository.LoadPropertyValue(currentDocument, "AMDocumentPropertySet._DOCLOCKID") as string;
                    currentCommand.Enabled = string.IsNullOrEmpty(oLockId);
                }
                else
                {
                    currentCommand.Enabled = (e.CurrentObject is BCFolder);
                }
            }

        }

        #endregion

        #endregion

        /// <summary>
        /// InitializeComponent runs first so that DisplayName and the register and unregister
        /// handlers are in place. Each command then gets its Execute and Load handlers before it is
        /// added to Commands.
        /// </summary>
        public MasterManagementExtensionComposer()
        {
            InitializeComponent();

            // This caption is only the initial one; OnMasterCommandLoad replaces it on every load.
            var command = new BCExtensionCommand(PublisherMeridianUIResources.ImportMastersCommand_Caption);
            command.Execute += this.OnMasterCommandExecute;
            command.Load += this.OnMasterCommandLoad;
            this.Commands.Add(command);

            var requestOwnerShip = new BCExtensionCommand(PublisherMeridianUIResources.RequestOwnershipCommand_Caption);
            requestOwnerShip.Execute += this.OnRequestOwnershipCommandExecute;
            requestOwnerShip.Load += this.OnRequestOwnershipCommandLoad;
            this.Commands.Add(requestOwnerShip);

            var releaseOwnership = new BCExtensionCommand(PublisherMeridianUIResources.ReleaseOwnershipCommand_Caption);
            releaseOwnership.Execute += this.OnReleaseOwnershipCommandExecute;
            releaseOwnership.Load += this.OnReleaseOwnershipCommandLoad;
            this.Commands.Add(releaseOwnership);

            var deleteMastersDoc = new BCExtensionCommand(PublisherMeridianUIResources.DeleteMasterCommand_Caption);
            deleteMastersDoc.Execute += this.OnDeleteMasterDocumentsCommandExecute;
            deleteMastersDoc.Load += this.OnDeleteMasterDocumentsCommandLoad;
            this.Commands.Add(deleteMastersDoc);
        }

        /// <summary>
        /// Loads the settings lazily from the host's script objects. While ExtensionHost is null it
        /// returns null and tries again on the next read. Setting null clears the cache, which
        /// forces a reload on the next read.
        /// </summary>
        private Settings PublishingSettings
        {
            get
            {
                if ((_publishingSettings == null) && (ExtensionHost != null))
                {
                    // Parameters
                    _publishingSettings = Settings.Load(ExtensionHost.ScriptObjects);
                }
                return _publishingSettings;
            }
            set { _publishingSettings = value; }
        }

        /// <summary>
        /// Registers the extension for the Management class, every folder type, each document type
        /// except the two excluded names, and the Project class.
        /// </summary>
        private void BCMasterManagementExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
        {
            BCExtension.AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.Management);

            foreach (BCFolderType folderType in e.Environment.FolderTypes)
                BCExtension.AddExtensionToFolderType(e.Environment, e.ExtensionRef, folderType);

            foreach (BCDocumentType docType in e.Environment.DocumentTypes)
            {
                // Both comparisons must fail for a type to be included. For example, a type named
                // "_hybridpartdocument" is also skipped because case is ignored.
                if (!string.Equals(docType.Name, HYBRIDPART_DOCUMENTTYPE_INTERNALNAME, StringComparison.OrdinalIgnoreCase)
                 && !string.Equals(docType.Name, EMERGENCY_DOCUMENTTYPE_INTERNALNAME, StringComparison.OrdinalIgnoreCase))
                {
                    BCExtension.AddExtensionToDocumentType(e.Environment, e.ExtensionRef, docType);
                }
            }

            BCExtension.AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.Project);
        }

        /// <summary>
        /// Job identifier carried in the batch operation's arguments under BatchArgument_JobId.
        /// Reading with no batch operation converts null through Convert.ToString.
        /// </summary>
        internal string BatchPublishJobName
        {
            get
            {
                return Convert.ToString(ExtensionHost.BatchOperation != null ? ExtensionHost.BatchOperation.Arguments[BatchArgument_JobId] : null);
            }

            set
            {
                // Without a batch operation the value is silently discarded, so a following read
                // does not return it.
                if (ExtensionHost.BatchOperation != null)
                    ExtensionHost.BatchOperation.Arguments[BatchArgument_JobId] = value;
            }
        }

        /// <summary>
        /// The import command is always visible and is never disabled here. Its caption names the
        /// project when a project is selected and falls back to the generic caption otherwise.
        /// </summary>
        private void OnMasterCommandLoad(object sender, CommandEventArgs e)
        {
            BCExtensionCommand currentCommand = (BCExtensionCommand)sender;

            if (currentCommand != null)
            {
                currentCommand.Visible = true;

                BCProject currentProject = e.CurrentObject as BCProject;

                if (currentProject != null)
                {
                    // The resource is used as a format string, with the project's display name as
                    // argument 0.
                    currentCommand.Caption = string.Format(PublisherMeridianUIResources.ImportMastersFor__Caption, currentProject.DisplayName);
                }
                else
                {
                    currentCommand.Caption = PublisherMeridianUIResources.ImportMastersCommand_Caption;
                }
            }
        }

        /// <summary>
        /// Reverses registration for the same targets and applies the same name exclusions, so
        /// types skipped at registration are not touched here either.
        /// </summary>
        private void MasterManagementExtensionComposer_ExtensionUnregister(object sender, ExtensionRegisterEventArgs e)
        {
            BCExtension.RemoveExtensionFromClass(e.Environment, e.ExtensionRef, ObjectKind.Management);

            // Remove this extension support from all folder types (virtual or not) for Project.
            foreach (BCFolderType folderType in e.Environment.FolderTypes)
                BCExtension.RemoveExtensionFromFolderType(e.Environment, e.ExtensionRef, folderType);

            // Remove this extension support to all ProjectDefinition.
            BCExtension.RemoveExtensionFromClass(e.Environment, e.ExtensionRef, ObjectKind.Project);

            // Remove this extension support to current DocumentType
            foreach (BCDocumentType docType in e.Environment.DocumentTypes)
            {
                if (!string.Equals(docType.Name, HYBRIDPART_DOCUMENTTYPE_INTERNALNAME, StringComparison.OrdinalIgnoreCase)
                 && !string.Equals(docType.Name, EMERGENCY_DOCUMENTTYPE_INTERNALNAME, StringComparison.OrdinalIgnoreCase))
                {
                    // Only document types that pass both name checks are detached, matching the
                    // set attached in BCMasterManagementExtensionComposer_ExtensionRegister.
                    BCExtension.RemoveExtensionFromDocumentType(e.Environment, e.ExtensionRef, docType);
                }
            }
        }

        #region Component Designer generated code

        /// <summary>
        /// Disposes the components container when it exists and disposing is true, then always
        /// defers to the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// DisplayName set here is also the title of every error box the handlers show. The two
        /// subscriptions connect registration and unregistration to the handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            this.DisplayName = "Meridian Master Management";
            this.ExtensionRegister += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.ExtensionRegisterEventArgs>(this.BCMasterManagementExtensionComposer_ExtensionRegister);
            this.ExtensionUnregister += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.ExtensionRegisterEventArgs>(this.MasterManagementExtensionComposer_ExtensionUnregister);
        }

        #endregion

    }
}
