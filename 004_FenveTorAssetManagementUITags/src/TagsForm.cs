/*
 * Provides a host extension page that lists the tags linked to the current object and opens
 * dialogs over those links. VisibilityCheck decides whether the page appears and builds the
 * presenter for the current object. Shown subscribes to the presenter's change event and binds,
 * and DataRelease unsubscribes and drops both presenter and data. The grid's columns are generated
 * from the presenter's table, captioned and hidden in ColumnAdded, and each gets a filter header.
 * After every dialog the presenter's OnReferencedDocumentsChanged is called so the list can be
 * rebound. TuneButtons recomputes which buttons are usable after binding, selection, filter or
 * read-only changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UI.Tags
{
    /// <summary>
    /// The "Tags" page the host shows for a document (or a folder with a reference placeholder): the
    /// tags linked to it, with buttons to go to a tag, show its properties, send the list to Excel,
    /// manage the links and synchronize them with the drawing's tags.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class TagsForm : BCExtensionPageControl
    {
        private static readonly ILog logger = LogManager.GetLogger(typeof(TagsForm));

        /// <summary>
        /// Null until a visibility check succeeds and again after DataRelease; Shown and
        /// TuneButtons check for that.
        /// </summary>
        private ILegacyTagsPresenter presenter;

        public TagsForm()
        {
            InitializeComponent();
            // The image column is unbound; setting NullValue to the same image lets cells with no
            // value show it.
            this.statusImageColumn.Image = AssetManagement_UI_Common.Tag_Regular_img;
            this.statusImageColumn.DefaultCellStyle.NullValue = this.statusImageColumn.Image;
        }

        /// <summary>
        /// The same presenter seen through its ILegacyPresenter interface, through which the grid
        /// data, reports and dialogs are reached.
        /// </summary>
        private ILegacyPresenter LegacyPresenter
        {
            get { return this.presenter; }
        }

        #region Page events

        private void TagsForm_VisibilityCheck(object sender, CancelEventArgs e)
        {
            try
            {
                // The as cast gives null for anything that is not a BCFSObject, and that hides the
                // page.
                BCFSObject currentObject = this.ExtensionHost.CurrentObject as BCFSObject;
                // Only documents and folders can hold tag references, and only users allowed to
                // see the asset management pages get the page.
                if (currentObject == null || !Models.Utilities.IsUserPrivilegedToViewAssetManagementPages(currentObject.ID, this.ExtensionHost.Repository))
                {
                    e.Cancel = true;
                    return;
                }
                // A new presenter is built on every visibility check, for the object current at
                // that moment.
                this.presenter = new LegacyTagsPresenter(this.ExtensionHost.Repository, this.ExtensionHost.Services, currentObject);
            }
            catch (AssetManagementException ex)
            {
                // Neither a document nor a folder with a reference placeholder: nothing to show.
                logger.Info(AssetManagement_UI_Tags.TagsForm_ErrorMessage_ObjectNotApplicable, ex);
                e.Cancel = true;
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_Tags.TagsForm_ErrorMessage_FormVisibilityCheckFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
                e.Cancel = true;
            }
        }

        private void TagsForm_Shown(object sender, PageShowEventArgs e)
        {
            if (this.presenter == null)
            {
                return;
            }
            // Removing before adding leaves exactly one subscription however many times Shown
            // fires.
            this.presenter.ReferencedDocumentsChanged -= this.presenter_ReferencedDocumentsChanged;
            this.presenter.ReferencedDocumentsChanged += this.presenter_ReferencedDocumentsChanged;
            this.BindTags();
        }

        private void TagsForm_DataRelease(object sender, EventArgs e)
        {
            if (this.presenter != null)
            {
                this.presenter.ReferencedDocumentsChanged -= this.presenter_ReferencedDocumentsChanged;
            }
            // The binding is cleared before the presenter goes, so the grid keeps no rows from the
            // released object.
            this.bindingSource.DataSource = null;
            this.presenter = null;
        }

        private void TagsForm_ReadOnlyChanged(object sender, EventArgs e)
        {
            this.TuneButtons();
        }

        private void presenter_ReferencedDocumentsChanged(object sender, EventArgs e)
        {
            this.BindTags();
        }

        #endregion

        #region Grid

        private void BindTags()
        {
            try
            {
                // The grid is bound again so that it makes the columns of the new table.
                this.tagsDataGridView.DataSource = null;
                // Turned on before binding, since the designer leaves it off; each column then
                // generated from the table raises ColumnAdded.
                this.tagsDataGridView.AutoGenerateColumns = true;
                this.bindingSource.DataSource = this.LegacyPresenter.GetReferencedDocuments();
                this.tagsDataGridView.DataSource = this.bindingSource;
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags.TagsForm_ErrorMessage_UnableToDisplayTags, ex);
                MessageBox.Show(string.Format(AssetManagement_UI_Tags.TagsForm_ErrorMessage_UnableToDisplayTags, ex.Message), this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Runs even after a failed bind, so the buttons match whatever the grid holds.
            this.TuneButtons();
        }

        private void tagsDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
        {
            // This also fires for the image column added in InitializeComponent, when no table is
            // bound yet; that column skips the caption step but still gets a filter header.
            DataTable table = this.bindingSource.DataSource as DataTable;
            if (e.Column.IsDataBound && table != null)
            {
                DataColumn column = table.Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = column.Caption;
                // A column is hidden only when it has a Hidden property set to true: missing or
                // false leaves it visible. A value that is not a bool makes the cast throw.
                e.Column.Visible = !column.ExtendedProperties.Contains("Hidden") || !(bool)column.ExtendedProperties["Hidden"];
            }
            // The existing header cell is passed into the filter cell, which keeps the header text
            // and adds the filter drop-down.
            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
        }

        /// <summary>
        /// The status cell is handed its image here; Mono ignores the column's Image and NullValue
        /// for a cell that is not bound.
        /// </summary>
        private void tagsDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Every cell in the column gets the same image, whatever the row's status.
            if (e.ColumnIndex == this.statusImageColumn.Index)
            {
                e.Value = this.statusImageColumn.Image;
            }
        }

        private void tagsDataGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // RowIndex is -1 on the header, so double-clicks there, as on the filter headers, do
            // not navigate.
            if (e.RowIndex >= 0)
            {
                UICommon.Utilities.GoToSelectedObject(this.ExtensionHost, this.tagsDataGridView);
            }
        }

        private void tagsDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            this.TuneButtons();
        }

        private void showAllLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Removes the filters of all columns; TuneButtons then hides the label, since no
            // filter status is left.
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(this.tagsDataGridView);
            this.TuneButtons();
        }

        #endregion

        #region Buttons

        private void goToObjectButton_Click(object sender, EventArgs e)
        {
            UICommon.Utilities.GoToSelectedObject(this.ExtensionHost, this.tagsDataGridView);
        }

        private void propertiesButton_Click(object sender, EventArgs e)
        {
            try
            {
                // The selected row's object id is read from the grid and passed on with the flag
                // and this page as owner.
                this.LegacyPresenter.ShowDocumentPropertiesEditor(UICommon.Utilities.GetSelectedObjectId(this.tagsDataGridView), true, this);
            }
            catch (Exception ex)
            {
                logger.Error(ex.Message, ex);
                MessageBox.Show(ex.Message, this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void reportButton_Click(object sender, EventArgs e)
        {
            try
            {
                // The report holds what the grid shows: its visible columns and the rows the
                // filter lets through.
                DataTable report = new DataTable();
                // The columns are kept in a list parallel to the report's, so cell values line up
                // with the report columns. Header texts become DataTable column names, which must
                // be unique, so a second column with a caption already used is left out.
                var columns = new List<DataGridViewColumn>();
                foreach (DataGridViewColumn column in this.tagsDataGridView.Columns)
                {
                    if (column.Visible && column.IsDataBound && !report.Columns.Contains(column.HeaderText))
                    {
                        report.Columns.Add(column.HeaderText);
                        columns.Add(column);
                    }
                }
                foreach (DataGridViewRow row in this.tagsDataGridView.Rows)
                {
                    // FormattedValue takes each cell as displayed, and ConvertAll keeps the column
                    // order of the report.
                    report.Rows.Add(columns.ConvertAll(column => row.Cells[column.Index].FormattedValue).ToArray());
                }
                // The title carries the display name of the object the tags are linked to.
                this.LegacyPresenter.SendReportToExcel(report, string.Format(AssetManagement_UI_Tags.TagsForm_ReferencedObjectsReportTitle, this.LegacyPresenter.ReferencesHolder.DisplayName));
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags.TagsForm_ErrorMessage_SendingReportToExcelFailed, ex);
                MessageBox.Show(string.Format(AssetManagement_UI_Tags.TagsForm_ErrorMessage_SendingReportToExcelFailed, ex.Message), this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void manageLinksButton_Click(object sender, EventArgs e)
        {
            try
            {
                var settings = Models.Utilities.GetEnvironmentSettings(this.ExtensionHost.Repository.Environment);
                // The inner using disposes the form first, then the link manager presenter, once
                // the dialog closes.
                using (var linkManagerPresenter = new LinkManagerPresenter(this.ExtensionHost.Repository, settings, this.LegacyPresenter.ReferencesHolder, this))
                using (var form = new ManageTagsForm(linkManagerPresenter))
                {
                    form.ShowDialog(this);
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags.TagsForm_ErrorMessage_LinkManagerFormError, ex);
                MessageBox.Show(string.Format(AssetManagement_UI_Tags.TagsForm_ErrorMessage_LinkManagerFormError, ex.Message), this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Links changed in the dialog before an error still show in the list.
                this.LegacyPresenter.OnReferencedDocumentsChanged();
            }
        }

        /// <summary>
        /// Opens the tag synchronizer of the drawing (or of its text tags when the drawing type has no
        /// tag extraction) and shows the links it left.
        /// </summary>
        private void autoCadSyncButton_Click(object sender, EventArgs e)
        {
            try
            {
                // True when the drawing type has no tag extraction, so the synchronizer works on
                // text tags instead.
                bool fromText = !this.presenter.IsAutoCadTagSynchronizationSupported;
                // A new synchronizer presenter is made for each click and disposed after its form.
                using (var synchronizerPresenter = this.presenter.CreateAutoCadTagSynchronizerPresenter(fromText, this))
                using (var form = new AutoCadTagSynchronizerForm(synchronizerPresenter))
                {
                    form.ShowDialog(this);
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags.TagsForm_ErrorMessage_AutoCadTagLinksSynchronizerFailed, ex);
                MessageBox.Show(string.Format(AssetManagement_UI_Tags.TagsForm_ErrorMessage_AutoCadTagLinksSynchronizerFailed, ex.Message), AssetManagement_UI_Tags.TagsForm_AutoCadTagLinksSynchronizer_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Called in finally as for manage links, so links changed before an error still
                // show.
                this.LegacyPresenter.OnReferencedDocumentsChanged();
            }
        }

        private void TuneButtons()
        {
            // The label shows only while some column filter is active.
            this.showAllLabel.Visible = !string.IsNullOrEmpty(DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(this.tagsDataGridView));
            // As on the Tags4Tag page: go to, properties, report and manage links while the page is read-only.
            bool oneSelected = this.ReadOnly && this.tagsDataGridView.SelectedRows.Count == 1;
            // Example: while ReadOnly is false these two stay disabled whatever is selected; while
            // true they need exactly one selected row.
            this.goToObjectButton.Enabled = this.propertiesButton.Enabled = oneSelected;
            this.reportButton.Enabled = this.ReadOnly && this.tagsDataGridView.RowCount > 0;
            // Needs a presenter, since the dialog is built from its references holder.
            this.manageLinksButton.Enabled = this.presenter != null && this.ReadOnly;
            // Hidden without a presenter or when the object supports neither drawing tags nor text
            // tags.
            this.autoCadSyncButton.Visible = this.presenter != null && (this.presenter.IsAutoCadTagSynchronizationSupported || this.presenter.IsTextTagsSupported);
            // Enabled only while the page is not read-only, the reverse of the other buttons.
            this.autoCadSyncButton.Enabled = !this.ReadOnly;
        }

        #endregion

        #region Component Designer generated code

        private IContainer components;
        private DataGridView tagsDataGridView;
        private DataGridViewImageColumn statusImageColumn;
        private BindingSource bindingSource;
        private LinkLabel showAllLabel;
        private FlowLayoutPanel buttonsPanel;
        private Button goToObjectButton;
        private Button propertiesButton;
        private Button reportButton;
        private Button manageLinksButton;
        private Button autoCadSyncButton;

        /// <summary>
        /// The components container holds the binding source, so disposing it releases the binding
        /// too.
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
        /// The image column is added before the data source is set, so it stays first ahead of the
        /// generated columns. BeginInit and EndInit batch the grid and binding source setup.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.tagsDataGridView = new DataGridView();
            this.statusImageColumn = new DataGridViewImageColumn();
            this.bindingSource = new BindingSource(this.components);
            this.showAllLabel = new LinkLabel();
            this.buttonsPanel = new FlowLayoutPanel();
            this.goToObjectButton = new Button();
            this.propertiesButton = new Button();
            this.reportButton = new Button();
            this.manageLinksButton = new Button();
            this.autoCadSyncButton = new Button();
            ((ISupportInitialize)(this.tagsDataGridView)).BeginInit();
            ((ISupportInitialize)(this.bindingSource)).BeginInit();
            this.buttonsPanel.SuspendLayout();
            this.SuspendLayout();
            //
            // tagsDataGridView
            //
            this.tagsDataGridView.AllowUserToAddRows = false;
            this.tagsDataGridView.AllowUserToDeleteRows = false;
            this.tagsDataGridView.AllowUserToResizeRows = false;
            this.tagsDataGridView.AutoGenerateColumns = false;
            this.tagsDataGridView.BackgroundColor = SystemColors.Window;
            this.tagsDataGridView.Columns.Add(this.statusImageColumn);
            this.tagsDataGridView.DataSource = this.bindingSource;
            this.tagsDataGridView.Dock = DockStyle.Fill;
            this.tagsDataGridView.Name = "tagsDataGridView";
            this.tagsDataGridView.ReadOnly = true;
            this.tagsDataGridView.RowHeadersVisible = false;
            this.tagsDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.tagsDataGridView.ColumnAdded += new DataGridViewColumnEventHandler(this.tagsDataGridView_ColumnAdded);
            this.tagsDataGridView.CellFormatting += new DataGridViewCellFormattingEventHandler(this.tagsDataGridView_CellFormatting);
            this.tagsDataGridView.CellMouseDoubleClick += new DataGridViewCellMouseEventHandler(this.tagsDataGridView_CellMouseDoubleClick);
            this.tagsDataGridView.SelectionChanged += new EventHandler(this.tagsDataGridView_SelectionChanged);
            //
            // statusImageColumn
            //
            this.statusImageColumn.HeaderText = "";
            this.statusImageColumn.Name = "statusImageColumn";
            this.statusImageColumn.Width = 24;
            //
            // showAllLabel
            //
            this.showAllLabel.AutoSize = true;
            this.showAllLabel.Dock = DockStyle.Top;
            this.showAllLabel.Name = "showAllLabel";
            this.showAllLabel.Text = "Show all";
            this.showAllLabel.Visible = false;
            this.showAllLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(this.showAllLabel_LinkClicked);
            //
            // buttonsPanel
            //
            this.buttonsPanel.AutoSize = true;
            this.buttonsPanel.Controls.AddRange(new Control[] { this.goToObjectButton, this.propertiesButton, this.reportButton, this.manageLinksButton, this.autoCadSyncButton });
            this.buttonsPanel.Dock = DockStyle.Bottom;
            this.buttonsPanel.Name = "buttonsPanel";
            //
            // buttons
            //
            this.goToObjectButton.AutoSize = true;
            this.goToObjectButton.Name = "goToObjectButton";
            this.goToObjectButton.Text = "&Go to";
            this.goToObjectButton.Click += new EventHandler(this.goToObjectButton_Click);
            this.propertiesButton.AutoSize = true;
            this.propertiesButton.Name = "propertiesButton";
            this.propertiesButton.Text = "&Properties";
            this.propertiesButton.Click += new EventHandler(this.propertiesButton_Click);
            this.reportButton.AutoSize = true;
            this.reportButton.Name = "reportButton";
            this.reportButton.Text = "&Report to Excel";
            this.reportButton.Click += new EventHandler(this.reportButton_Click);
            this.manageLinksButton.AutoSize = true;
            this.manageLinksButton.Name = "manageLinksButton";
            this.manageLinksButton.Text = "&Manage links...";
            this.manageLinksButton.Click += new EventHandler(this.manageLinksButton_Click);
            this.autoCadSyncButton.AutoSize = true;
            this.autoCadSyncButton.Name = "autoCadSyncButton";
            this.autoCadSyncButton.Text = "&Synchronize Tags...";
            this.autoCadSyncButton.Click += new EventHandler(this.autoCadSyncButton_Click);
            //
            // TagsForm
            //
            this.Caption = "Tags";
            this.Controls.Add(this.tagsDataGridView);
            this.Controls.Add(this.showAllLabel);
            this.Controls.Add(this.buttonsPanel);
            this.Name = "TagsForm";
            this.Size = new Size(600, 400);
            this.VisibilityCheck += new EventHandler<CancelEventArgs>(this.TagsForm_VisibilityCheck);
            this.Shown += new EventHandler<PageShowEventArgs>(this.TagsForm_Shown);
            this.DataRelease += new EventHandler(this.TagsForm_DataRelease);
            this.ReadOnlyChanged += new EventHandler(this.TagsForm_ReadOnlyChanged);
            ((ISupportInitialize)(this.tagsDataGridView)).EndInit();
            ((ISupportInitialize)(this.bindingSource)).EndInit();
            this.buttonsPanel.ResumeLayout(false);
            this.buttonsPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
