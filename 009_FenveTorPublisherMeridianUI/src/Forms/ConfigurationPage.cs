/*
 * Edits the publishing service settings, and only when the host's current object is a
 * BCEnvironment; otherwise every handler returns at once and the page is hidden. DataInitialize
 * loads Settings from the host's script objects. When the repository names a server, its address
 * replaces the saved one and the credentials are cleared; then the single publishing section is
 * initialized. DataValidating pings the configuration service through DoValidate and cancels
 * validation when the ping fails. DataValidated lets the section finish and then saves Settings.
 * The _validated flag links these steps: DataInitialize clears it, a successful ping sets it, and
 * ReadOnlyChanged copies ReadOnly into it.
 */
#region

using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FenveTor.Publisher.MeridianUI.Properties;
using FenveTor.EnterpriseService.Client;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

#endregion

namespace FenveTor.Publisher.MeridianUI.Forms
{
    [ComVisible(false)]
    public class ConfigurationPage : BCExtensionPageControl
    {
        /// <summary>
        /// While true, DataValidating accepts the page without pinging the server again.
        /// </summary>
        private bool _validated;
        private readonly PublishingSectionControl _ctrlPublishing;
        private IContainer components;
        private CollapsiblePanel clpnlSettings;

        private bool ConfigurationMode
        {
            get { return ExtensionHost.CurrentObject is BCEnvironment; }
        }

        #region - Public Properties -

        /// <summary>
        /// Null until DataInitialize runs in configuration mode; DataValidated saves it, so it
        /// depends on that earlier load.
        /// </summary>
        public Settings Settings { get; private set; }

        #endregion

        #region - CTOR/Overrides -

        public ConfigurationPage()
        {
            InitializeComponent();

            // create and add all sub-controls
            _ctrlPublishing = new PublishingSectionControl(this);
            clpnlSettings.Add(_ctrlPublishing, _ctrlPublishing.Title, false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region - Page Events Handlers -

        private void ConfigurationPage_DataInitialize(object sender, InitializeEventArgs e)
        {
            if (!ConfigurationMode) return;

            Settings = Settings.Load(ExtensionHost.ScriptObjects);

            // When the Meridian server address is specified then this address should be user as
            // the publisher service address when specifid
            string address = Utils.GetHyperionServerAddress(ExtensionHost.Repository);
            // A non-empty repository address wins over the saved one, and the saved user name and
            // password are replaced with empty strings.
            if (!string.IsNullOrEmpty(address))
            {
                Settings.ServerAddress = address;
                Settings.UserName = "";
                Settings.UserPassword = "";
            }

            // Freshly loaded settings must be pinged again before the page can be accepted.
            _validated = false;

            // initialize all sections
            _ctrlPublishing.DataInitialize();
            _ctrlPublishing.DataValidating();
        }


        private void ConfigurationPage_DataValidating(object sender, PageDataValidateEventArgs e)
        {
            if (!ConfigurationMode) return;

            if (!_validated)
            {
                DoValidate();
                // A failed ping cancels acceptance and leaves _validated false, so the next
                // attempt pings again.
                e.Cancel = !_validated;
                e.HandleError = !_validated;
            }
        }

        private void ConfigurationPage_DataValidated(object sender, EventArgs e)
        {
            if (!ConfigurationMode) return;

            _ctrlPublishing.DataValidated();
            
            // Runs after the section's DataValidated call, so any change it makes to Settings is
            // saved too.
            Settings.Save(ExtensionHost.ScriptObjects);
        }

        /// <summary>
        ///     Do settings validation
        /// </summary>
        private void DoValidate()
        {
            try
            {
                _validated = false;
                SuspendLayout();
                Cursor = Cursors.WaitCursor;

                // An exception from building the helper or from the ping goes to the catch and
                // leaves _validated false.
                var serviceHelper = new ServiceHelper(Settings.ServerAddress, Settings.UserName, Settings.UnsafeUserPassword);
                serviceHelper.ConfigurationService.Ping("FenveTor.Publisher.MeridianUI");
                _validated = true;
            }
            catch (Exception ex)
            {
                // A timeout gets the server-not-available text with the configured address; any
                // other failure shows its own message.
                var message = ex is TimeoutException ? string.Format(PublisherMeridianUIResources.Timeout_ServerNotAvailable, Settings.ServerAddress) : ex.Message;
                MessageBox.Show(ExtensionHost, string.Format(PublisherMeridianUIResources.SettingsValidationFailed, Caption, message), Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Layout and cursor are restored whether the ping succeeded or not.
                ResumeLayout();
                Cursor = Cursors.Default;
            }
        }

        private void ConfigurationPage_ReadOnlyChanged(object sender, EventArgs e)
        {
            if (!ConfigurationMode) return;

            Enabled = !ReadOnly;
            // A read-only page counts as validated, so no ping runs for settings that can't be
            // changed; becoming editable sets the flag back to false.
            _validated = ReadOnly;
        }

        private void ConfigurationPage_VisibilityCheck(object sender, CancelEventArgs e)
        {
            e.Cancel = !ConfigurationMode;
        }

        #endregion

        private void InitializeComponent()
        {
            this.clpnlSettings = new CollapsiblePanel();
            this.SuspendLayout();
            // 
            // clpnlSettings
            // 
            this.clpnlSettings.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.clpnlSettings.BackColor = SystemColors.Control;
            this.clpnlSettings.Location = new Point(3, 3);
            this.clpnlSettings.MinimumSize = new Size(60, 25);
            this.clpnlSettings.Name = "clpnlSettings";
            this.clpnlSettings.Size = new Size(508, 332);
            this.clpnlSettings.TabIndex = 0;
            // 
            // ConfigurationPage
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Control;
            this.Caption = "Enterprise Server";
            this.Controls.Add(this.clpnlSettings);
            this.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte) (0)));
            this.Name = "ConfigurationPage";
            this.Size = new Size(514, 338);
            this.VisibilityCheck += new EventHandler<CancelEventArgs>(this.ConfigurationPage_VisibilityCheck);
            this.ReadOnlyChanged += new EventHandler(this.ConfigurationPage_ReadOnlyChanged);
            this.DataValidating += new EventHandler<PageDataValidateEventArgs>(this.ConfigurationPage_DataValidating);
            this.DataValidated += new EventHandler(this.ConfigurationPage_DataValidated);
            this.DataInitialize += new EventHandler<InitializeEventArgs>(this.ConfigurationPage_DataInitialize);
            this.ResumeLayout(false);
        }
    }
}
