/*
 * Shows, in a grid, the documents that reference the current object, each with its path, as a page
 * hosted in the extension host. On each show the page builds a legacy presenter for the current
 * object, subscribes to its ReferencedDocumentsChanged event and loads the presenter's table into
 * bindingSource, which feeds the grid. The folder filter is a LIKE filter set on bindingSource, so
 * the grid and the Excel report see the same rows. DataRelease closes the viewer and drops the
 * presenter. After every change, TuneButtons recomputes which buttons work from the selection, the
 * row count, whether a presenter exists and whether a filter is set.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    /// <summary>
    /// The Where Used page: the documents that reference the current tag, or the main tag of the
    /// current folder, with their paths. The list can be narrowed to a folder, sent to Excel, and
    /// the selected document shown in the viewer; the link manager changes the links.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class WhereUsedForm : BCExtensionPageControl
    {
        /// <summary>
        /// One logger serves all instances. Each caught failure is logged here before a message box
        /// reports it.
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(WhereUsedForm));

        /// <summary>
        /// This is null before the first show, after a failed show and after DataRelease.
        /// TuneButtons disables the link and folder buttons while it is null.
        /// </summary>
        private ILegacyPresenter presenter;

        /// <summary>
        /// This is non-null only while the viewer is open. ViewerForm_FormClosed clears it, so it
        /// also serves as the open flag for the viewer toggle.
        /// </summary>
        private DocumentsViewerForm viewerForm;

        /// <summary>
        /// The folder whose documents alone are listed; null lists all.
        /// </summary>
        private string folderPath;

        public WhereUsedForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The designer container owns bindingSource, so disposing the container releases it too.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Event handlers

        /// <summary>
        /// The page shows when the user may view asset management pages and the page visibility
        /// script gives no explicit false. A failure hides it.
        /// </summary>
        private void WhereUsedForm_VisibilityCheck(object sender, CancelEventArgs e)
        {
            try
            {
                // The cast throws when the current object is not a BCFSObject. The catch below
                // then hides the page.
                if (!Models.Utilities.IsUserPrivilegedToViewAssetManagementPages(((BCFSObject)this.ExtensionHost.CurrentObject).ID, this.ExtensionHost.Repository))
                {
                    e.Cancel = true;
                    return;
                }

                // A null result leaves the page visible; only an explicit false hides it. A result
                // that is not a bool fails the cast and lands in the catch.
                object resultObject = this.ExtensionHost.ScriptObjects.EvaluateScriptExpression(Names.Scripts.WhereUsedPageVisibilityCheck);
                if (resultObject != null && ((bool)resultObject == false))
                {
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_FormVisibilityCheckFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Any failure hides the page rather than showing it half-checked.
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Each show builds the presenter for the current object, so the list always belongs to it.
        /// </summary>
        private void WhereUsedForm_Shown(object sender, PageShowEventArgs e)
        {
            try
            {
                // Releasing first unhooks the old presenter's event and unbinds the grid, even if
                // building the new presenter throws below.
                ReleasePresenter();
                var currentObject = this.ExtensionHost.CurrentObject as BCFSObject;
                if (currentObject == null)
                {
                    throw new AssetManagementException(string.Format(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_ObjectNotApplicable, this.ExtensionHost.CurrentObject));
                }

                // The new presenter is assigned only after the holder check passes. On failure
                // this.presenter stays null, and TuneButtons then disables the link and folder
                // buttons.
                var newPresenter = new LagacyWhereUsedPresenter(this.ExtensionHost, currentObject);
                if (((ILegacyPresenter)newPresenter).ReferencesHolder == null)
                {
                    throw new AssetManagementException(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_ReferenceHolderIsNotDefined);
                }

                this.presenter = newPresenter;
                this.presenter.ReferencedDocumentsChanged += this.Presenter_ReferencedDocumentsChanged;
                // LoadDocuments reads this.presenter, so it must run after the assignment above.
                LoadDocuments();
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_UnableDisplayDocuments, ex);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_UnableDisplayDocuments, ex), this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // This runs after a successful show and after a failed one, so the buttons always
            // match the final state.
            TuneButtons();
        }

        private void WhereUsedForm_DataRelease(object sender, EventArgs e)
        {
            if (this.viewerForm != null)
            {
                // Close raises FormClosed, and ViewerForm_FormClosed then clears the field and
                // resets the button caption.
                this.viewerForm.Close();
            }
            ReleasePresenter();
        }

        private void Presenter_ReferencedDocumentsChanged(object sender, EventArgs e)
        {
            // This is raised, among other places, by manageLinksButton_Click after the link
            // manager closes. The folder filter survives, because LoadDocuments reapplies it.
            LoadDocuments();
            TuneButtons();
        }

        private void documentsDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            TuneButtons();
            // The open viewer follows the selected row.
            RefreshViewer();
        }

        private void documentsDataGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // A header double-click arrives with RowIndex -1 and goes nowhere.
            if (e.RowIndex >= 0)
                UICommon.Utilities.GoToSelectedObject(this.ExtensionHost, this.documentsDataGridView);
        }

        /// <summary>
        /// A bound column takes its header from the data column's caption and is hidden when the
        /// data column is marked hidden.
        /// </summary>
        private void documentsDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
        {
            if (e.Column.IsDataBound)
            {
                // The column is looked up by DataPropertyName in the table behind bindingSource.
                // This handler fires for each column that AutoGenerateColumns creates.
                DataColumn column = ((DataTable)this.bindingSource.DataSource).Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = column.Caption;
                // Example: ExtendedProperties["Hidden"] = true gives Visible false; a missing key
                // or false gives Visible true.
                e.Column.Visible = !column.ExtendedProperties.Contains("Hidden") || !(bool)column.ExtendedProperties["Hidden"];
            }
        }

        private void showAllLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // A null path makes ApplyFolderFilter remove the filter and hide this link.
            this.folderPath = null;
            ApplyFolderFilter();
        }

        #endregion

        #region Buttons

        private void goToObjectButton_Click(object sender, EventArgs e)
        {
            UICommon.Utilities.GoToSelectedObject(this.ExtensionHost, this.documentsDataGridView);
        }

        private void propertiesButton_Click(object sender, EventArgs e)
        {
            try
            {
                // The ID comes from the single selected row; the button is enabled only when
                // exactly one row is selected.
                this.presenter.ShowDocumentPropertiesEditor(UICommon.Utilities.GetSelectedObjectId(this.documentsDataGridView), true, this);
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_WhereUsed.ShowPropertiesFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The report holds the rows the folder filter leaves.
        /// </summary>
        private void reportButton_Click(object sender, EventArgs e)
        {
            try
            {
                // With a DataTable as DataSource, List is a DataView. ToTable copies only the rows
                // that pass the current filter.
                var view = this.bindingSource.List as DataView;
                if (view == null)
                {
                    throw new AssetManagementException(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_DataSourceIsNotDataTable);
                }
                this.presenter.SendReportToExcel(view.ToTable(), string.Format(AssetManagement_UI_WhereUsed.WhereUsedForm_ReferencedDocumentsReportTitle, this.presenter.ReferencesHolder.DisplayName));
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_SendingReportToExcelFailed, ex);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_SendingReportToExcelFailed, ex), AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The folder dialog opens on the current folder when the page shows one, else on the vault's
        /// root.
        /// </summary>
        private void folderFilterButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Disposing the dialog ends its use of the repository and services.
                using (var dialog = new BCOpenFolderDialog(this.ExtensionHost.Repository, this.ExtensionHost.Services))
                {
                    dialog.Description = AssetManagement_UI_WhereUsed.SelectFolderForPathFilterDIalog_Description;
                    var currentFolder = this.ExtensionHost.CurrentObject as BCFolder;
                    if (currentFolder != null)
                    {
                        dialog.ObjectID = currentFolder.ID;
                    }
                    if (dialog.ShowDialog(this))
                    {
                        // The folder object is disposed as soon as its path is read; only the path
                        // string is kept.
                        using (var folder = this.ExtensionHost.Repository.GetFSObject(dialog.ObjectID))
                        {
                            this.folderPath = folder.Path;
                        }
                        // Cancelling the dialog keeps the previous filter unchanged.
                        ApplyFolderFilter();
                    }
                }
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_WhereUsed.ApplyFolderFilterFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The link manager works on its own clone and commits there; the list is reloaded when it
        /// closes, even after a failure, so links changed before it still show.
        /// </summary>
        private void manageLinksButton_Click(object sender, EventArgs e)
        {
            try
            {
                try
                {
                    // LoadEnvironmentSettings falls back to an empty set. The inner using disposes
                    // the form before its presenter.
                    using (ILinkManagerPresenter linkManagerPresenter = new LinkManagerPresenter(this.ExtensionHost.Repository, LoadEnvironmentSettings(), this.presenter.ReferencesHolder, this))
                    using (var form = new ManageWhereUsedForm(linkManagerPresenter))
                    {
                        form.ShowDialog(this);
                    }
                }
                finally
                {
                    // The repository is refreshed before the event is raised, so the reload reads
                    // the committed links. Because this is a finally block, an exception from the
                    // dialog still reaches the outer catch after the reload.
                    this.ExtensionHost.Repository.Refresh();
                    this.presenter.OnReferencedDocumentsChanged();
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_LinkManagerFormError, ex);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_LinkManagerFormError, ex), this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Shows the viewer with the selected document, or closes it when it is open.
        /// </summary>
        private void viewerButton_Click(object sender, EventArgs e)
        {
            try
            {
                // A second click closes the viewer; FormClosed then resets the field and the
                // caption.
                if (this.viewerForm != null)
                {
                    this.viewerForm.Close();
                    return;
                }

                try
                {
                    // A construction failure is wrapped so that its message appears inside the
                    // outer "unable to show" message.
                    this.viewerForm = new DocumentsViewerForm();
                }
                catch (Exception ex)
                {
                    throw new AssetManagementException(string.Format(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_ViewerFormCreationFailed, ex.Message), ex);
                }
                // Subscribing before Show means the field is cleared however the viewer closes.
                this.viewerForm.FormClosed += this.ViewerForm_FormClosed;
                this.viewerForm.Show(this);
                this.viewerButton.Text = AssetManagement_UI_WhereUsed.HideViewerCaption;
                // The viewer loads the current selection at once, without waiting for the next
                // selection change.
                RefreshViewer();
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_WhereUsed.UnableShowViewer, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void ViewerForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            this.viewerForm = null;
            this.viewerButton.Text = AssetManagement_UI_WhereUsed.ShowViewerCaption;
        }

        #endregion

        #region Loading, filtering, viewer

        /// <summary>
        /// The presenter gives no table when nothing references the object; the page then says so.
        /// </summary>
        private void LoadDocuments()
        {
            try
            {
                // This returns null when nothing references the object.
                DataTable table = this.presenter.GetReferencedDocuments();
                this.bindingSource.DataSource = table;
                // The grid takes up a new table only when it is bound again.
                this.documentsDataGridView.DataSource = null;
                this.documentsDataGridView.DataSource = this.bindingSource;
                // The label appears only for a null table; an empty table shows an empty grid.
                this.noObjectsFoundLabel.Visible = table == null;
                // The current folderPath is reapplied to the new table, so the filter survives a
                // reload.
                ApplyFolderFilter();
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_BindingFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Keeps the documents whose path lies below the chosen folder.
        /// </summary>
        private void ApplyFolderFilter()
        {
            // With a null table, DataSource is not a DataTable, so no filter is set.
            if (string.IsNullOrEmpty(this.folderPath) || !(this.bindingSource.DataSource is DataTable))
            {
                this.bindingSource.RemoveFilter();
            }
            else
            {
                // "[" is escaped first, so the brackets added for "*" and "%" are not escaped
                // again. The quote is doubled for the string literal. Example: "\Proj\A[1]\" trims
                // to "\Proj\A[1]", becomes "\Proj\A[[]1]" and then the pattern "\Proj\A[[]1]\*".
                // The trailing "\*" keeps "\Proj\AB" from matching the folder "\Proj\A". The root
                // "\" trims to "" and gives "\*".
                string pattern = this.folderPath.TrimEnd('\\').Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]").Replace("'", "''") + "\\*";
                // The column name is bracketed in the filter expression.
                this.bindingSource.Filter = string.Format("[{0}] LIKE '{1}'", PresenterBase.ObjectPathColumnName, pattern);
            }
            // The "show all" link and the report button depend on the filter, so the buttons are
            // recomputed.
            TuneButtons();
        }

        private void RefreshViewer()
        {
            if (this.viewerForm == null)
                return;

            try
            {
                // With no selection the ID is empty and the viewer is cleared. An object that is
                // not a BCDocument also clears it.
                string documentId = UICommon.Utilities.GetSelectedObjectId(this.documentsDataGridView);
                this.viewerForm.Document = string.IsNullOrEmpty(documentId) ? null : this.ExtensionHost.Repository.GetFSObject(documentId) as BCDocument;
            }
            catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_ViewerFormRefreshFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_WhereUsed.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private EnvironmentSet LoadEnvironmentSettings()
        {
            try
            {
                // Only AssetManagementException is caught here; any other exception reaches the
                // caller's catch in manageLinksButton_Click.
                return Models.Utilities.GetEnvironmentSettings(this.ExtensionHost.Repository.Environment);
            }
            catch (AssetManagementException ex)
            {
                logger.Warn(AssetManagement_UI_WhereUsed.WhereUsedForm_WarningMessage_CannonLoadEvironmentSettings, ex);
                return new EnvironmentSet();
            }
        }

        private void ReleasePresenter()
        {
            // The grid is unbound before the presenter is dropped, so no rows of the old object
            // stay on screen.
            this.bindingSource.DataSource = null;
            if (this.presenter != null)
            {
                // Unsubscribing stops the old presenter from reloading this page.
                this.presenter.ReferencedDocumentsChanged -= this.Presenter_ReferencedDocumentsChanged;
                this.presenter = null;
            }
        }

        private void TuneButtons()
        {
            // MultiSelect is off, so at most one row can be selected.
            bool oneSelected = this.documentsDataGridView.SelectedRows.Count == 1;
            this.goToObjectButton.Enabled = this.propertiesButton.Enabled = oneSelected;
            // RowCount counts only the rows that pass the filter, so a filter that leaves none
            // disables the report.
            this.reportButton.Enabled = this.documentsDataGridView.RowCount > 0;
            this.manageLinksButton.Enabled = this.folderFilterButton.Enabled = this.presenter != null;
            // The "show all" link is visible only while a folder filter is set.
            this.showAllLabel.Visible = !string.IsNullOrEmpty(this.bindingSource.Filter);
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// The "show all" text is read from ManageWhereUsedForm's resources under the key
        /// "showAllFoundLabel.Text".
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.bindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.documentsDataGridView = new System.Windows.Forms.DataGridView();
            this.buttonsPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.goToObjectButton = new System.Windows.Forms.Button();
            this.propertiesButton = new System.Windows.Forms.Button();
            this.reportButton = new System.Windows.Forms.Button();
            this.manageLinksButton = new System.Windows.Forms.Button();
            this.folderFilterButton = new System.Windows.Forms.Button();
            this.viewerButton = new System.Windows.Forms.Button();
            this.showAllLabel = new System.Windows.Forms.LinkLabel();
            this.noObjectsFoundLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.documentsDataGridView)).BeginInit();
            this.buttonsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // documentsDataGridView
            // 
            this.documentsDataGridView.AllowUserToAddRows = false;
            this.documentsDataGridView.AllowUserToDeleteRows = false;
            this.documentsDataGridView.AutoGenerateColumns = true;
            this.documentsDataGridView.BackgroundColor = System.Drawing.SystemColors.Window;
            this.documentsDataGridView.DataSource = this.bindingSource;
            this.documentsDataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentsDataGridView.MultiSelect = false;
            this.documentsDataGridView.Name = "documentsDataGridView";
            this.documentsDataGridView.ReadOnly = true;
            this.documentsDataGridView.RowHeadersVisible = false;
            this.documentsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.documentsDataGridView.TabIndex = 0;
            this.documentsDataGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.documentsDataGridView_CellMouseDoubleClick);
            this.documentsDataGridView.SelectionChanged += new System.EventHandler(this.documentsDataGridView_SelectionChanged);
            this.documentsDataGridView.ColumnAdded += new System.Windows.Forms.DataGridViewColumnEventHandler(this.documentsDataGridView_ColumnAdded);
            // 
            // buttonsPanel
            // 
            this.buttonsPanel.AutoSize = true;
            this.buttonsPanel.Controls.Add(this.goToObjectButton);
            this.buttonsPanel.Controls.Add(this.propertiesButton);
            this.buttonsPanel.Controls.Add(this.reportButton);
            this.buttonsPanel.Controls.Add(this.manageLinksButton);
            this.buttonsPanel.Controls.Add(this.folderFilterButton);
            this.buttonsPanel.Controls.Add(this.viewerButton);
            this.buttonsPanel.Controls.Add(this.showAllLabel);
            this.buttonsPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.buttonsPanel.Name = "buttonsPanel";
            this.buttonsPanel.TabIndex = 1;
            // 
            // goToObjectButton
            // 
            this.goToObjectButton.AutoSize = true;
            this.goToObjectButton.Name = "goToObjectButton";
            this.goToObjectButton.Text = "&Go to";
            this.goToObjectButton.Click += new System.EventHandler(this.goToObjectButton_Click);
            // 
            // propertiesButton
            // 
            this.propertiesButton.AutoSize = true;
            this.propertiesButton.Name = "propertiesButton";
            this.propertiesButton.Text = "&Properties";
            this.propertiesButton.Click += new System.EventHandler(this.propertiesButton_Click);
            // 
            // reportButton
            // 
            this.reportButton.AutoSize = true;
            this.reportButton.Name = "reportButton";
            this.reportButton.Text = "&Report";
            this.reportButton.Click += new System.EventHandler(this.reportButton_Click);
            // 
            // manageLinksButton
            // 
            this.manageLinksButton.AutoSize = true;
            this.manageLinksButton.Name = "manageLinksButton";
            this.manageLinksButton.Text = "&Manage links...";
            this.manageLinksButton.Click += new System.EventHandler(this.manageLinksButton_Click);
            // 
            // folderFilterButton
            // 
            this.folderFilterButton.AutoSize = true;
            this.folderFilterButton.Name = "folderFilterButton";
            this.folderFilterButton.Text = "&Folder...";
            this.folderFilterButton.Click += new System.EventHandler(this.folderFilterButton_Click);
            // 
            // viewerButton
            // 
            this.viewerButton.AutoSize = true;
            this.viewerButton.Name = "viewerButton";
            this.viewerButton.Text = AssetManagement_UI_WhereUsed.ShowViewerCaption;
            this.viewerButton.Click += new System.EventHandler(this.viewerButton_Click);
            // 
            // showAllLabel
            // 
            this.showAllLabel.AutoSize = true;
            this.showAllLabel.Name = "showAllLabel";
            this.showAllLabel.Text = new System.ComponentModel.ComponentResourceManager(typeof(ManageWhereUsedForm)).GetString("showAllFoundLabel.Text");
            this.showAllLabel.Visible = false;
            this.showAllLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.showAllLabel_LinkClicked);
            // 
            // noObjectsFoundLabel
            // 
            this.noObjectsFoundLabel.AutoSize = true;
            this.noObjectsFoundLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.noObjectsFoundLabel.Name = "noObjectsFoundLabel";
            this.noObjectsFoundLabel.Text = AssetManagement_UI_WhereUsed.NoObjectsFound;
            this.noObjectsFoundLabel.Visible = false;
            // 
            // WhereUsedForm
            // 
            this.Caption = "Where Used";
            this.Controls.Add(this.documentsDataGridView);
            this.Controls.Add(this.noObjectsFoundLabel);
            this.Controls.Add(this.buttonsPanel);
            this.Name = "WhereUsedForm";
            this.Size = new System.Drawing.Size(600, 400);
            this.VisibilityCheck += new System.EventHandler<System.ComponentModel.CancelEventArgs>(this.WhereUsedForm_VisibilityCheck);
            this.Shown += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs>(this.WhereUsedForm_Shown);
            this.DataRelease += new System.EventHandler(this.WhereUsedForm_DataRelease);
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.documentsDataGridView)).EndInit();
            this.buttonsPanel.ResumeLayout(false);
            this.buttonsPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// The container owns bindingSource, and Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// bindingSource sits between the presenter's table and the grid, and holds the folder
        /// filter.
        /// </summary>
        private System.Windows.Forms.BindingSource bindingSource;
        private System.Windows.Forms.DataGridView documentsDataGridView;
        private System.Windows.Forms.FlowLayoutPanel buttonsPanel;
        private System.Windows.Forms.Button goToObjectButton;
        private System.Windows.Forms.Button propertiesButton;
        private System.Windows.Forms.Button reportButton;
        private System.Windows.Forms.Button manageLinksButton;
        private System.Windows.Forms.Button folderFilterButton;
        private System.Windows.Forms.Button viewerButton;
        private System.Windows.Forms.LinkLabel showAllLabel;
        private System.Windows.Forms.Label noObjectsFoundLabel;

        #endregion
    }
}
