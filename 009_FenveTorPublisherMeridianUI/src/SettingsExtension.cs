/*
 * Settings extension for the metastore. It supplies the configuration page and a command that
 * opens the publisher queue in the shell. When registered, it attaches itself to the root
 * metastore class and creates the publish privilege if missing; when unregistered, it only
 * detaches. The command loads Settings, connects with the stored address and decrypted
 * credentials, and asks the configuration service for the queue URL of the current repository. It
 * then launches that URL, reporting launch failures in a message box.
 */
namespace FenveTor.Publisher.MeridianUI {
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.IO;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;

	using FenveTor.EnterpriseService.Client;
	using FenveTor.Publisher.MeridianUI.Forms;
	using FenveTor.Publisher.MeridianUI.Properties;
	using FenveTor.InnoCielo.Meridian;
	using FenveTor.InnoCielo.Meridian.Design;
	using FenveTor.InnoCielo.Meridian.Server;

	[
		Guid("2eae334c-002e-4f25-a077-aa3dbb015ab3"),
		ClassInterface(ClassInterfaceType.None),
		ProgId("BCPublisher.MeridianUI.Settings")
	]
	[ComVisible(true)]
	public class SettingsExtension : MeridianExtension {
        public SettingsExtension()
			: base(new SettingsExtensionComposer()) {
		}
	}

	#region SettingsExtensionComposer

	[ComVisible(false)]
	public class SettingsExtensionComposer : BCExtension {

		#region Construction

		public SettingsExtensionComposer() {
			InitializeComponent();
				
			// The caption comes from resources; Execute and Load are attached before the command
			// is added so both handlers are in place once the host sees it.
			var command = new BCExtensionCommand(
				PublisherMeridianUIResources.OpenQueueCommand_Caption);
			command.Execute += this.OpenQueueCommand_Execute;
			command.Load += this.OpenQueueCommand_Load;

			this.Commands.Add(command);
		}

		#endregion Construction

		#region Protected properties

		public override List<BCExtensionPageControl> Pages {
			get {
				// A new ConfigurationPage is built on every read.
				return new List<BCExtensionPageControl> { new ConfigurationPage() };
			}
		}
		#endregion Protected properties

		#region Event handlers
                private void OpenQueueCommand_Load(object sender, CommandEventArgs e)
                {
                    BCExtensionCommand command = (BCExtensionCommand)sender;
                    // Hides the command unless the host's current object is a BCEnvironment, which
                    // Execute relies on when it reads the repository name.
                    command.Visible = (this.ExtensionHost.CurrentObject is BCEnvironment);
                }

		private void OpenQueueCommand_Execute(object sender, CommandEventArgs e) {
			Settings settings = Settings.Load(ExtensionHost.ScriptObjects);
			// Passes the decrypted password; an undecryptable stored value arrives here as an
			// empty string.
			ServiceHelper serviceHelper = new ServiceHelper(settings.ServerAddress,
			                                                settings.UserName,
			                                                settings.UnsafeUserPassword);
			
			string repository = ((BCRepositoryObject)(this.ExtensionHost.CurrentObject as BCEnvironment)).Repository.Name;
			string publisheURL = serviceHelper.ConfigurationService.GetPublisherQueueURL(repository);
			try {
				// The URL is handed to Process.Start, which opens it through its shell
				// association.
				System.Diagnostics.Process.Start(publisheURL);
			} catch (Exception exception) {
				// Only FileNotFoundException and Win32Exception are shown to the user; anything
				// else is rethrown with its stack trace kept by the bare throw.
				if (exception is FileNotFoundException || exception is Win32Exception) {
					string errorMessage =
						string.Format(
							PublisherMeridianUIResources.OpenQueueFailed,
							publisheURL,
							exception.Message);
					MessageBox.Show(this.ExtensionHost,
					                errorMessage,
					                this.DisplayName,
					                MessageBoxButtons.OK,
					                MessageBoxIcon.Error);
					return;}
				else {
					throw;
				}
			}
		}

		private void PublishSettingsExtensionComposer_ExtensionRegister(
			object sender,
			ExtensionRegisterEventArgs e) {
			e.ExtensionRef.TypeID = "AMMetaStore";
			// Attaches this extension to the root metastore class; the unregister handler removes
			// it from the same class.
			BCExtension.AddExtensionToClass(e.Environment, e.ExtensionRef,
			                                ObjectKind.RootAMMetaStore);
			// The privilege is created only if absent, so registering again does not duplicate it;
			// its category is set on the object NewPrivilege returns.
			if (!e.Environment.Privileges.Contains(
				MeridianKnownNames.PublishPrivilege)) {
				e.Environment.NewPrivilege(
					MeridianKnownNames.PublishPrivilege,
					PublisherMeridianUIResources.PublishDocumentPrivilege_DisplayName)
					.Category = MeridianKnownNames.PublishPrivilegeCategory;
			}
		}

		private void PublishSettingsUIExtensionComposer_ExtensionUnregister(
			object sender,
			ExtensionRegisterEventArgs e) {
			// Only the class attachment is removed; the privilege created at registration stays in
			// the environment.
			BCExtension.RemoveExtensionFromClass(e.Environment, e.ExtensionRef,
			                                     ObjectKind.RootAMMetaStore);
		}

		#endregion Event handlers

		#region Protected methods

		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion Protected methods

		#region Components designer generated code

		private IContainer components;

		/// <summary>
		/// Sets the display name and wires the register and unregister handlers from the
		/// constructor, before the command is added.
		/// </summary>
		private void InitializeComponent() {

			this.DisplayName = "BCPublisher.MeridianUI.Settings";
			this.ExtensionRegister += this.PublishSettingsExtensionComposer_ExtensionRegister;
			this.ExtensionUnregister +=
				this.PublishSettingsUIExtensionComposer_ExtensionUnregister;
		}

		#endregion Components designer generated code
	}

	#endregion SettingsExtensionComposer
}
