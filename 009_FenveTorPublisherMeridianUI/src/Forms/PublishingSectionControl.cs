/*
 * Shows and saves the publishing settings of a configuration page: duplicate handling, a rendition
 * job and three update content jobs. DataInitialize fills read-only text boxes from the stored
 * settings. DataValidating then fetches the job lists from the repository and swaps each text box
 * for a drop-down list, leaving both hidden where a fetch throws. DataValidated writes selections
 * back only for the lists that loaded, tracked by _renditionJobs and _updateJobsLoaded, and may
 * then rewrite several lookup lists in the repository, so it depends on the state DataValidating
 * leaves behind.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
using FenveTor.Publisher.MeridianAPI;
using FenveTor.EnterpriseService.Contracts.DataContracts.Renditions.LookUpList;

namespace FenveTor.Publisher.MeridianUI.Forms
{
    /// <summary>
    /// Each job has a combo box and a read-only text box placed at the same spot in the layout, and
    /// the Data methods toggle Visible so at most one of each pair shows.
    /// </summary>
    public class PublishingSectionControl : SectionControl
    {
        #region Fields

        /// <summary>
        /// Kept in the same order as the items of cbRenditionJob, so a combo index is also an index
        /// into this array. It stays null until DataValidating loads it, and is null again after a
        /// failed load.
        /// </summary>
        private PublishingConfiguration[] _renditionJobs;

        /// <summary>
        /// True only after DataValidating has loaded the update content jobs.
        /// </summary>
        private bool _updateJobsLoaded;

        #endregion

        #region Constructor & Dispose

        /// <summary>
        /// Leaves ConfigurationPage unset, while every Data method reads
        /// ConfigurationPage.Settings, so a working instance needs the other constructor.
        /// </summary>
        public PublishingSectionControl()
        {
            //
            // The InitializeComponent() call inside is used by the designer.
            //
            InitializeComponent();
        }

        /// <summary>
        /// The base constructor throws ArgumentNullException for a null page and runs its own
        /// InitializeComponent before this one.
        /// </summary>
        public PublishingSectionControl(ConfigurationPage configurationPage)
            : base(configurationPage)
        {
            //
            // The InitializeComponent() call inside is used by the designer.
            //
            InitializeComponent();
        }

        #endregion

        /// <summary>
        /// Initilizes the controls used to display the actual user data.
        /// </summary>
        public override void DataInitialize()
        {
            var settings = ConfigurationPage.Settings;
            chbPreventDuplicate.Checked = settings.PreventDuplicate;
            chbFailOnDuplicate.Checked = settings.FailOnDuplicate;
            tbRenditionJob.Text = !string.IsNullOrEmpty(settings.RenditionJob)
                                      ? settings.RenditionJob
                                      : string.Empty;

            chbSyncRenditionLookups.Checked = settings.SyncRenditionLookups;

            // Clearing and hiding the drop-downs returns the control to its read-only state, so
            // lists filled by an earlier validation do not remain on screen; the sync checkbox
            // stays hidden until the rendition job list loads.
            cbRenditionJob.Items.Clear();
            cbRenditionJob.Visible = false;
            tbRenditionJob.Visible = true;
            chbSyncRenditionLookups.Visible = false;

            tbSyncRefs.Text = !string.IsNullOrEmpty(settings.UpdateRefsJob) ? settings.UpdateRefsJob : string.Empty;
            tbSyncRefs.Visible = true;
            cbSyncRefs.Items.Clear();
            cbSyncRefs.Visible = false;

            tbSyncTbFromDoc.Text = !string.IsNullOrEmpty(settings.UpdateFromDocJob)
                                       ? settings.UpdateFromDocJob
                                       : string.Empty;
            tbSyncTbFromDoc.Visible = true;
            cbSyncTbFromDoc.Items.Clear();
            cbSyncTbFromDoc.Visible = false;

            tbSyncTbToDoc.Text = !string.IsNullOrEmpty(settings.UpdateToDocJob) ? settings.UpdateToDocJob : string.Empty;
            tbSyncTbToDoc.Visible = true;
            cbSyncTbToDoc.Items.Clear();
            cbSyncTbToDoc.Visible = false;
        }

        /// <summary>
        /// Validates the user provided data prior to the actual update of the section data
        /// on the object instance. This is done using the <see cref="ConfigurationPage.Validating"/>
        /// event which will be called on closing the section.
        /// </summary>
        public override void DataValidating()
        {
            SuspendLayout();
            var settings = ConfigurationPage.Settings;

            cbRenditionJob.Visible = false;
            tbRenditionJob.Visible = true;
            chbSyncRenditionLookups.Visible = false;

            // Cleared before reloading so repeated validation does not append the same job names
            // twice.
            cbRenditionJob.Items.Clear();

            try
            {
                // The array order matches the combo items added below, which DataValidated relies
                // on to read TargetClusterName by SelectedIndex.
                _renditionJobs = Utils.GetRenditionJobs(ConfigurationPage.Settings, ConfigurationPage.ExtensionHost.Repository);

                foreach (var job in _renditionJobs)
                    cbRenditionJob.Items.Add(job.DisplayName);

                // IndexOf returns -1 when the stored name is not among the loaded names; for
                // example, a stored job that no longer exists leaves nothing selected, and
                // DataValidated then saves Convert.ToString(null), an empty string.
                cbRenditionJob.SelectedIndex = !string.IsNullOrEmpty(settings.RenditionJob)
                                                   ? cbRenditionJob.Items.IndexOf(settings.RenditionJob)
                                                   : -1;
                cbRenditionJob.Visible = true;
                tbRenditionJob.Visible = false;
                chbSyncRenditionLookups.Visible = true;
            }
            catch (Exception ex)
            {
                // On failure the text box is hidden too, the error text replaces label2's caption,
                // and a null _renditionJobs tells DataValidated to keep the stored RenditionJob.
                cbRenditionJob.Visible = false;
                tbRenditionJob.Visible = false;
                chbSyncRenditionLookups.Visible = false;
                _renditionJobs = null;
                label2.Text = ex.Message;
            }

            // The update text boxes are hidden before the fetch, so if it throws neither the text
            // box nor the combo of any update job is shown.
            cbSyncRefs.Visible = false;
            cbSyncRefs.Items.Clear();
            tbSyncRefs.Visible = false;

            cbSyncTbFromDoc.Visible = false;
            cbSyncTbFromDoc.Items.Clear();
            tbSyncTbFromDoc.Visible = false;

            cbSyncTbToDoc.Visible = false;
            cbSyncTbToDoc.Items.Clear();
            tbSyncTbToDoc.Visible = false;
            _updateJobsLoaded = false;

            try
            {
                // Jobs are routed to one of three combos by UpdateJobType; a type outside the
                // three cases is ignored.
                foreach (var job in Utils.GetUpdateContentJobs(ConfigurationPage.Settings, ConfigurationPage.ExtensionHost.Repository))
                {
                    switch (job.UpdateJobType)
                    {
                        case UpdateJobTypeEnum.UpdateRendition:
                            cbSyncRefs.Items.Add(job.DisplayName);
                            break;

                        case UpdateJobTypeEnum.FromDocument:
                            cbSyncTbFromDoc.Items.Add(job.DisplayName);
                            break;

                        case UpdateJobTypeEnum.ToDocument:
                            cbSyncTbToDoc.Items.Add(job.DisplayName);
                            break;
                    }

                }

                // Same rule as the rendition job: a stored name missing from the loaded list, or
                // an empty one, gives index -1 and no selection.
                cbSyncRefs.SelectedIndex = !string.IsNullOrEmpty(settings.UpdateRefsJob)
                                                   ? cbSyncRefs.Items.IndexOf(settings.UpdateRefsJob)
                                                   : -1;

                cbSyncTbFromDoc.SelectedIndex = !string.IsNullOrEmpty(settings.UpdateFromDocJob)
                                           ? cbSyncTbFromDoc.Items.IndexOf(settings.UpdateFromDocJob)
                                           : -1;

                cbSyncTbToDoc.SelectedIndex = !string.IsNullOrEmpty(settings.UpdateToDocJob)
                                           ? cbSyncTbToDoc.Items.IndexOf(settings.UpdateToDocJob)
                                           : -1;

                cbSyncRefs.Visible = true;
                cbSyncTbFromDoc.Visible = true;
                cbSyncTbToDoc.Visible = true;
                // Set last, after all three lists are filled and selected, so a throw anywhere in
                // the try leaves it false and DataValidated keeps the stored update job names.
                _updateJobsLoaded = true;
            }
            catch (Exception ex)
            {
                // The error is shown in label1 and the captions of the other two update jobs are
                // hidden, leaving a single message above the three empty slots.
                label1.Text = ex.Message;
                label3.Visible = false;
                label4.Visible = false;
            }
        }

        /// <summary>
        /// Indicates the the data has been validated and will be stored.
        /// The developer should use this method to update any internal
        /// data stores or to set public properties.
        /// </summary>
        public override void DataValidated()
        {
            var settings = ConfigurationPage.Settings;
            settings.PreventDuplicate = chbPreventDuplicate.Checked;
            // Without this guard a failed load would overwrite the stored name with an empty
            // string, since SelectedItem is null after Items.Clear.
            if (_renditionJobs != null)
                settings.RenditionJob = Convert.ToString(cbRenditionJob.SelectedItem);
            // Saved whether or not its checkbox was shown, because the checkbox still holds the
            // value DataInitialize loaded.
            settings.SyncRenditionLookups = chbSyncRenditionLookups.Checked;
            settings.FailOnDuplicate = chbFailOnDuplicate.Checked;
            if (_updateJobsLoaded)
            {
                settings.UpdateToDocJob = Convert.ToString(cbSyncTbToDoc.SelectedItem);
                settings.UpdateRefsJob = Convert.ToString(cbSyncRefs.SelectedItem);
                settings.UpdateFromDocJob = Convert.ToString(cbSyncTbFromDoc.SelectedItem);
            }
            
            // When the rendition load failed the combo was cleared, so SelectedIndex is -1 and the
            // null _renditionJobs is not indexed.
            var selectedClusterName = cbRenditionJob.SelectedIndex != -1
                                          ? _renditionJobs[cbRenditionJob.SelectedIndex].TargetClusterName
                                          : null;
            // A null capability, or an unchecked sync option, skips every lookup list update.
            var lookUpListCapability = Utils.GetLookUpListCapability(settings, selectedClusterName);
            if (lookUpListCapability != null && settings.SyncRenditionLookups)
            {
                // Each call replaces the full contents of one named lookup list with the given
                // values.
                SyncLookupList("Rendition Page Color", lookUpListCapability.PageColorNames);
                SyncLookupList("Rendition Page Layout", lookUpListCapability.PageLayoutNames);
                SyncLookupList("Rendition Page Orientation", lookUpListCapability.PageOrientationNames);
                SyncLookupList("Rendition Page Size", lookUpListCapability.PageMediaSizeNames);
                SyncLookupList("Rendition Page Pen Table", lookUpListCapability.PenStyleNames);
                SyncLookupList("Rendition Page XOD Resolution", lookUpListCapability.XODResolutions);
                // Enumerable.Range(1, 15) yields the strings "1" through "15", fifteen values in
                // all.
                SyncLookupList("Rendition Print Quality", Enumerable.Range(1, 15).Select(x => x.ToString()));
            }
        }

        private void chbPreventDuplicate_CheckedChanged(object sender, EventArgs e)
        {
            // Fail-on-duplicate can only be changed while prevent-duplicate is checked.
            chbFailOnDuplicate.Enabled = chbPreventDuplicate.Checked;
        }

        private void SyncLookupList(string name, IEnumerable<string> values)
        {
            // The object returned by ExtensionHost.Repository is disposed at the end of every
            // call, so each list update fetches the property again.
            using (var repository = ConfigurationPage.ExtensionHost.Repository)
            {
                var environment = repository.Environment;

                InnoCielo.Meridian.Server.BCLookupList lookupList;
                // Lists are looked up by display name; a missing one is created with an internal
                // name of "BCP_" plus the name without spaces, e.g. "Rendition Page Size" becomes
                // "BCP_RenditionPageSize", and its display name is set to the original.
                if (!repository.Environment.LookupLists.TryGetValue(name, out lookupList))
                {
                    var internalName = "BCP_" + name.Replace(" ", "");
                    lookupList = environment.NewLookupList(internalName);
                    lookupList.DisplayName = name;
                }
                // Emptied first so the new values replace the old ones rather than being appended
                // to them.
                lookupList.ClearLookupList();

                foreach (var value in values)
                    lookupList.AddValue(value);

            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            chbPreventDuplicate = new CheckBox();
            chbFailOnDuplicate = new CheckBox();
            chbSyncRenditionLookups = new CheckBox();
            cbRenditionJob = new ComboBox();
            tbRenditionJob = new TextBox();
            label2 = new Label();
            cbSyncTbToDoc = new ComboBox();
            tbSyncTbToDoc = new TextBox();
            label1 = new Label();
            cbSyncTbFromDoc = new ComboBox();
            tbSyncTbFromDoc = new TextBox();
            label3 = new Label();
            cbSyncRefs = new ComboBox();
            tbSyncRefs = new TextBox();
            label4 = new Label();
            label5 = new Label();
            SuspendLayout();
            // 
            // chbPreventDuplicate
            // 
            chbPreventDuplicate.AutoSize = true;
            chbPreventDuplicate.FlatStyle = FlatStyle.System;
            chbPreventDuplicate.Location = new Point(8, 3);
            chbPreventDuplicate.Name = "chbPreventDuplicate";
            chbPreventDuplicate.Size = new Size(174, 18);
            chbPreventDuplicate.TabIndex = 10;
            chbPreventDuplicate.Text = "Prevent duplicate registration";
            chbPreventDuplicate.UseVisualStyleBackColor = true;
            chbPreventDuplicate.CheckedChanged += chbPreventDuplicate_CheckedChanged;
            // 
            // chbFailOnDuplicate
            // 
            chbFailOnDuplicate.AutoSize = true;
            chbFailOnDuplicate.FlatStyle = FlatStyle.System;
            chbFailOnDuplicate.Location = new Point(25, 27);
            chbFailOnDuplicate.Name = "chbFailOnDuplicate";
            chbFailOnDuplicate.Size = new Size(314, 18);
            chbFailOnDuplicate.TabIndex = 11;
            chbFailOnDuplicate.Text = "Fail the whole batch operation when any duplicate is found";
            chbFailOnDuplicate.UseVisualStyleBackColor = true;
            // 
            // chbSyncRenditionLookups
            // 
            chbSyncRenditionLookups.AutoSize = true;
            chbSyncRenditionLookups.FlatStyle = FlatStyle.System;
            chbSyncRenditionLookups.Location = new Point(8, 51);
            chbSyncRenditionLookups.Name = "chbSyncRenditionLookups";
            chbSyncRenditionLookups.Size = new Size(190, 18);
            chbSyncRenditionLookups.TabIndex = 15;
            chbSyncRenditionLookups.Text = "Synchronize rendition lookup lists";
            chbSyncRenditionLookups.UseVisualStyleBackColor = true;
            // 
            // cbRenditionJob
            // 
            cbRenditionJob.DropDownStyle = ComboBoxStyle.DropDownList;
            cbRenditionJob.FlatStyle = FlatStyle.System;
            cbRenditionJob.FormattingEnabled = true;
            cbRenditionJob.Location = new Point(8, 115);
            cbRenditionJob.Name = "cbRenditionJob";
            cbRenditionJob.Size = new Size(228, 21);
            cbRenditionJob.TabIndex = 14;
            // 
            // tbRenditionJob
            // 
            tbRenditionJob.Location = new Point(8, 114);
            tbRenditionJob.Name = "tbRenditionJob";
            tbRenditionJob.ReadOnly = true;
            tbRenditionJob.Size = new Size(228, 21);
            tbRenditionJob.TabIndex = 13;
            tbRenditionJob.TabStop = false;
            tbRenditionJob.Text = "<tbRenditionJob>";
            // 
            // label2
            // 
            label2.AutoSize = true;
            label2.Location = new Point(5, 95);
            label2.Name = "label2";
            label2.Size = new Size(89, 13);
            label2.TabIndex = 12;
            label2.Text = "Create rendition:";
            // 
            // cbSyncTbToDoc
            // 
            cbSyncTbToDoc.DropDownStyle = ComboBoxStyle.DropDownList;
            cbSyncTbToDoc.FlatStyle = FlatStyle.System;
            cbSyncTbToDoc.FormattingEnabled = true;
            cbSyncTbToDoc.Location = new Point(8, 167);
            cbSyncTbToDoc.Name = "cbSyncTbToDoc";
            cbSyncTbToDoc.Size = new Size(228, 21);
            cbSyncTbToDoc.TabIndex = 18;
            // 
            // tbSyncTbToDoc
            // 
            tbSyncTbToDoc.Location = new Point(8, 167);
            tbSyncTbToDoc.Name = "tbSyncTbToDoc";
            tbSyncTbToDoc.ReadOnly = true;
            tbSyncTbToDoc.Size = new Size(228, 21);
            tbSyncTbToDoc.TabIndex = 17;
            tbSyncTbToDoc.TabStop = false;
            tbSyncTbToDoc.Text = "<tbSyncTbToDoc>";
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Location = new Point(5, 147);
            label1.Name = "label1";
            label1.Size = new Size(137, 13);
            label1.TabIndex = 16;
            label1.Text = "Write title block properties:";
            // 
            // cbSyncTbFromDoc
            // 
            cbSyncTbFromDoc.DropDownStyle = ComboBoxStyle.DropDownList;
            cbSyncTbFromDoc.FlatStyle = FlatStyle.System;
            cbSyncTbFromDoc.FormattingEnabled = true;
            cbSyncTbFromDoc.Location = new Point(8, 219);
            cbSyncTbFromDoc.Name = "cbSyncTbFromDoc";
            cbSyncTbFromDoc.Size = new Size(228, 21);
            cbSyncTbFromDoc.TabIndex = 21;
            // 
            // tbSyncTbFromDoc
            // 
            tbSyncTbFromDoc.Location = new Point(8, 219);
            tbSyncTbFromDoc.Name = "tbSyncTbFromDoc";
            tbSyncTbFromDoc.ReadOnly = true;
            tbSyncTbFromDoc.Size = new Size(228, 21);
            tbSyncTbFromDoc.TabIndex = 20;
            tbSyncTbFromDoc.TabStop = false;
            tbSyncTbFromDoc.Text = "<tbSyncTbFromDoc>";
            // 
            // label3
            // 
            label3.AutoSize = true;
            label3.Location = new Point(5, 199);
            label3.Name = "label3";
            label3.Size = new Size(136, 13);
            label3.TabIndex = 19;
            label3.Text = "Read title block properties:";
            // 
            // cbSyncRefs
            // 
            cbSyncRefs.DropDownStyle = ComboBoxStyle.DropDownList;
            cbSyncRefs.FlatStyle = FlatStyle.System;
            cbSyncRefs.FormattingEnabled = true;
            cbSyncRefs.Location = new Point(8, 271);
            cbSyncRefs.Name = "cbSyncRefs";
            cbSyncRefs.Size = new Size(228, 21);
            cbSyncRefs.TabIndex = 24;
            // 
            // tbSyncRefs
            // 
            tbSyncRefs.Location = new Point(8, 271);
            tbSyncRefs.Name = "tbSyncRefs";
            tbSyncRefs.ReadOnly = true;
            tbSyncRefs.Size = new Size(228, 21);
            tbSyncRefs.TabIndex = 23;
            tbSyncRefs.TabStop = false;
            tbSyncRefs.Text = "<tbSyncRefs>";
            // 
            // label4
            // 
            label4.AutoSize = true;
            label4.Location = new Point(5, 251);
            label4.Name = "label4";
            label4.Size = new Size(124, 13);
            label4.TabIndex = 22;
            label4.Text = "Synchronize references:";
            // 
            // label5
            // 
            label5.AutoSize = true;
            label5.Location = new Point(5, 78);
            label5.Name = "label5";
            label5.Size = new Size(245, 13);
            label5.TabIndex = 25;
            label5.Text = "Select the Publisher jobs to perform these actions";
            // 
            // PublishingSectionControl
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            Controls.Add(label5);
            Controls.Add(cbSyncRefs);
            Controls.Add(tbSyncRefs);
            Controls.Add(label4);
            Controls.Add(cbSyncTbFromDoc);
            Controls.Add(tbSyncTbFromDoc);
            Controls.Add(label3);
            Controls.Add(cbSyncTbToDoc);
            Controls.Add(tbSyncTbToDoc);
            Controls.Add(label1);
            Controls.Add(chbPreventDuplicate);
            Controls.Add(chbFailOnDuplicate);
            Controls.Add(chbSyncRenditionLookups);
            Controls.Add(cbRenditionJob);
            Controls.Add(tbRenditionJob);
            Controls.Add(label2);
            Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 204);
            Name = "PublishingSectionControl";
            Size = new Size(343, 307);
            Title = "Publishing";
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        #region Windows Form Designer generated code

        private IContainer components;
        private CheckBox chbPreventDuplicate;
        private CheckBox chbFailOnDuplicate;
        private CheckBox chbSyncRenditionLookups;
        private ComboBox cbRenditionJob;
        private TextBox tbRenditionJob;
        private Label label2;
        private ComboBox cbSyncTbToDoc;
        private TextBox tbSyncTbToDoc;
        private Label label1;
        private ComboBox cbSyncTbFromDoc;
        private TextBox tbSyncTbFromDoc;
        private Label label3;
        private ComboBox cbSyncRefs;
        private TextBox tbSyncRefs;
        private Label label4;
        private Label label5;
        #endregion
    }
}
