/*
 * Shows the rows of the presenter's DataTable in a read-only, virtual-mode grid with auto-filter
 * headers, and lets the user open, inspect, report on or relink the listed objects. The
 * constructor takes the presenter, builds the controls and restores saved column widths. The host
 * then drives the page. VisibilityCheck can hide the page, Shown asks the presenter to load and
 * binds its data once, and DataRelease saves the widths and unbinds. TuneButtons recomputes the
 * filter link and button states whenever selection, binding or read-only state changes. The
 * presenter supplies the data, the direction column name, the refresh and the link-manager
 * presenter.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Data;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
 
namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    [System.Runtime.InteropServices.ComVisible(false)]
	public partial class Tags4TagForm: BCExtensionPageControl
	{
        /// <summary>
        /// The presenter is required, and a null one throws before any control is created. Column
        /// images are set after InitializeComponent because the columns exist only from then on.
        /// RestoreSettings comes last because it needs the grid's columns.
        /// </summary>
        internal Tags4TagForm(ITags4TagFormPresenter presenter)
		{
            if (presenter == null)
			{
                throw new ArgumentNullException();
			}
	
			this.presenter = presenter;
			InitializeComponent();

			// The status column shows the same tag image in every row. The direction column's own
			// image is the incoming icon, which per-row values replace in CellValueNeeded and
			// CellFormatting.
			referencedStatusImageColumn.Image = AssetManagement_UI_Common.Tag_Regular_img;
			referencedDirectionIconColumn.Image = AssetManagement_UI_Common.Incoming_Regular_img;
			// At this point only the two image columns exist, so Shown calls Restore again once
			// the data-bound columns are generated.
			RestoreSettings();
        }

        #region Event handlers
        /// <summary>
        /// This handlers allows cancelling the visibility of the form by setting the e.Cancel = true
		/// This handler checks the value of the 'PageVisibilityCheckScriptName' script rule.
        /// </summary>
        private void Tags4TagForm_VisibilityCheck(object sender, CancelEventArgs e)
        {
            try
			{
                // The privilege check runs first and returns early, so the script rule is not
                // evaluated for users without access. If the current object is not a BCDocument,
                // the cast throws and the catch below hides the page.
                if (!Models.Utilities.IsUserPrivilegedToViewAssetManagementPages(((BCDocument)this.ExtensionHost.CurrentObject).ID, this.ExtensionHost.Repository))
                {
                    e.Cancel = true;
                    return;
                }

                // A null result means the rule gave no answer and the page stays visible; only an
                // explicit false hides it. A non-bool result fails the cast and ends in the catch,
                // which also hides the page.
                object resultObject = this.ExtensionHost.ScriptObjects.EvaluateScriptExpression(PageVisibilityCheckScriptName);
                if (resultObject != null && ((bool)resultObject == false))
                {
                    e.Cancel = true;
                }
            }
			catch (Exception ex)
            {
                string message = string.Format(AssetManagement_UI_Tags4Tag.Tags4TagForm_ErrorMsg_FormVisibilityCheckFailed, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, AssetManagement_UI_Tags4Tag.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                e.Cancel = true;
            }
        }

        private void Tags4TagForm_Shown(object sender, PageShowEventArgs e)
        {
            try
			{
                // The presenter prepares its data first. Binding happens only while DataSource is
                // null, that is on the first show after construction or after DataRelease.
                this.presenter.OnPageShown(sender, e);

                if (this.bindingSource.DataSource == null)
                {
                    // to avoid fields in row template for new item that will be part of bound data
                    this.bindingSource.DataSource = null;

                    // With AutoGenerateColumns on, the grid adds one column per DataTable column,
                    // and each one passes through ColumnAdded for its caption, visibility and
                    // filter header.
                    this.referencedDataGridView.AutoGenerateColumns = true;
                    this.bindingSource.DataSource = this.presenter.Data;

                    // Widths saved for the generated columns can only be applied now that those
                    // columns exist.
                    this.gridViewColumnWidthMaintainer.Restore(this.referencedDataGridView.Columns);
                }

                this.TuneButtons();
            }
            catch (Exception exc)
            {
                // A failure is logged and reported, but the page is not hidden.
                logger.Error(AssetManagement_UI_Tags4Tag.Tags4TagForm_ErrorMessage_UnableToDisplayTags, exc);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.Tags4TagForm_ErrorMessage_UnableToDisplayTags, exc), AssetManagement_UI_Tags4Tag.DisplayTags4TagError, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void Tags4TagForm_DataRelease(object sender, EventArgs e)
        {
            // Widths are saved before unbinding so that the data-bound columns are still present
            // when they are measured.
            this.SaveSettings();

            // Clearing the source makes the next Shown bind the presenter's data again.
            this.bindingSource.DataSource = null;
        }

		private void referencedDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
		{
			if (e.Column.IsDataBound)
			{
				// The grid column is matched to its DataTable column by DataPropertyName, and its
				// header takes the DataColumn caption.
				DataColumn column = presenter.Data.Columns[e.Column.DataPropertyName];
				e.Column.HeaderText = column.Caption;
			
				// A column stays visible unless the extended property "Hidden" exists and is true.
				// For example, if the property is absent or false the column is shown, and if it
				// is true the column is hidden.
				e.Column.Visible = !column.ExtendedProperties.Contains("Hidden") || !(bool)column.ExtendedProperties["Hidden"];
			}

            // Every column, including the two image columns, gets its existing header cell wrapped
            // in an auto-filter header cell.
            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
		}

        private void referencedDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            // In virtual mode only the direction column is supplied here. An exact ordinal "In"
            // yields null, which CellFormatting turns into the incoming icon, and any other value,
            // including "in", gives the outgoing icon.
            if (e.ColumnIndex == referencedDirectionIconColumn.Index)
            {
                var rowView = referencedDataGridView.Rows[e.RowIndex].DataBoundItem as DataRowView;
                if (rowView != null)
                {
                    var dataRow = rowView.Row;
                    if (dataRow != null)
                    {
                        bool incoming = "In".Equals(dataRow[this.presenter.ReferenceDirectionColumn].ToString(), StringComparison.Ordinal);
                        e.Value = incoming ? null : AssetManagement_UI_Common.Outgoing_Regular_img;
                    }
                }
            }
        }

        private void referencedDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
            if (e.ColumnIndex == referencedStatusImageColumn.Index) e.Value = referencedStatusImageColumn.Image;
            // A null direction value means incoming, so it falls back to the column's incoming
            // image.
            if (e.ColumnIndex == referencedDirectionIconColumn.Index && e.Value == null) e.Value = referencedDirectionIconColumn.Image;
        }

        private void referencedDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            this.TuneButtons();
        }

        private void referencedDataGridView_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            // Binding changes the row count, which decides whether the report button is enabled.
            this.TuneButtons();
        }

		private void referencedDataGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			// RowIndex is -1 for the header row, so a double-click on a header does not navigate.
			if (e.RowIndex >= 0)
				UICommon.Utilities.GoToSelectedObject(this.ExtensionHost, this.referencedDataGridView);
		}

		private void showAllLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Clears every auto-filter on the grid so that all rows are shown again.
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(this.referencedDataGridView);
        }

		private void Tags4TagForm_ReadOnlyChanged(object sender, EventArgs e)
		{
			this.TuneButtons();
		}

        #endregion
        #region Buttons

        private void goToObjectButton_Click(object sender, EventArgs e)
        {
            UICommon.Utilities.GoToSelectedObject(this.ExtensionHost, this.referencedDataGridView);
        }

        private void reportButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Any object other than a BCDocument raises an AssetManagementException, which the
                // catch below reports.
                BCDocument currentDocument = this.ExtensionHost.CurrentObject as BCDocument;
                if (currentDocument == null)
                {
                    throw new AssetManagementException(string.Format(AssetManagement_UI_Tags4Tag.Tags4Tag_ErrorMessage_ObjectNotApplicable, this.ExtensionHost.CurrentObject.GetType().Name));
                }

                // The report mirrors what the grid shows. The first column holds the raw
                // direction, followed by each visible column except the two image columns.
                List<int> properColumnsIndexes = new List<int>();
                DataTable dataTable = new DataTable();
                var directionColumn = new DataColumn(AssetManagement_UI_Tags4Tag.Tags4TagForm_ReportReferenceDicrectionColumn_Name);
                dataTable.Columns.Add(directionColumn);

                foreach (DataGridViewColumn column in this.referencedDataGridView.Columns)
                {
                    if (column.Index != referencedStatusImageColumn.Index && column.Index != referencedDirectionIconColumn.Index && column.Visible)
                    {
                        string columnName = column.HeaderText;
                        int count = 1;
                        // Duplicate headers get a numeric suffix. With three "Name" columns, the
                        // first becomes "Name", the second "Name 1", and the third tries "Name 1",
                        // finds it taken, and becomes "Name 2".
                        while (dataTable.Columns.Contains(columnName))
                        {
                            columnName = column.HeaderText + " " + count;
                            count++;
                        }

                        dataTable.Columns.Add(new DataColumn(columnName));
                        properColumnsIndexes.Add(column.Index);
                    }
                }

                foreach (DataGridViewRow row in this.referencedDataGridView.Rows)
                {
                    // Only visible rows are exported, and cells use FormattedValue so the sheet
                    // shows the text the user sees.
                    if (row.Visible)
                    {
                        List<object> newRow = new List<object>(properColumnsIndexes.Count);
                        string referenceDirection = null;
                        var rowView = row.DataBoundItem as DataRowView;
                        if (rowView != null)
                        {
                            var dataRow = rowView.Row;
                            if (dataRow != null)
                            {
                                // Rows that are not bound to a DataRowView export a null
                                // direction.
                                referenceDirection = dataRow[this.presenter.ReferenceDirectionColumn].ToString();
                            }
                        }
                        newRow.Add(referenceDirection);
                        foreach (int columnIndex in properColumnsIndexes)
                        {
                            newRow.Add(row.Cells[columnIndex].FormattedValue);
                        }

                        dataTable.Rows.Add(newRow.ToArray());
                    }
                }

                ExcelReporter.Send(dataTable, string.Format(AssetManagement_UI_Tags4Tag.Tags4Tag_ReferencedObjectsReportTitle, currentDocument.DisplayName));
            }
            catch (AssetManagementException exc)
            {
                // Only AssetManagementException is caught here, so other exceptions leave this
                // handler.
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.Tags4Tag_ErrorMessage_SendingReportToExcelFailed, exc), AssetManagement_UI_Tags4Tag.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void propertiesButton_Click(object sender, EventArgs e)
		{
			try
			{
				UICommon.Utilities.ShowSelectedDocumentPropertiesEditor(this.ExtensionHost.Repository, this.ExtensionHost.Services, this.referencedDataGridView, true, this);
			}
			catch (Exception exc)
			{
				string message = string.Format(AssetManagement_UI_Tags4Tag.ShowPropertiesFailed, exc.Message);
				logger.Error(message, exc);
				MessageBox.Show(message, AssetManagement_UI_Tags4Tag.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

        private void manageLinksButton_Click(object sender, EventArgs e)
        {
			// List-change events stay off while the dialog runs and the data refreshes, so the
			// grid does not redraw for each change.
			bindingSource.RaiseListChangedEvents = false;
			try
			{
				try
				{
					using (ILinkManagerPresenter linkManagerPresenter = this.presenter.GetManageLinksFormPresenter(this))
					{
						var form = new Tags4TagLinkManagerForm(linkManagerPresenter);
						form.ShowDialog();
					}
				}
				catch (Exception exc)
				{
					logger.Error(AssetManagement_UI_Tags4Tag.Tags4TagForm_ErrorMessage_LinkManagerFormError, exc);
					MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.Tags4TagForm_ErrorMessage_LinkManagerFormError, exc), this.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				finally
				{
					// The repository and the presenter data are refreshed even if the dialog
					// failed or could not be opened.
					this.ExtensionHost.Repository.Refresh();
					this.presenter.RefreshData();
				}
			}
			finally
			{
                bindingSource.RaiseListChangedEvents = true;
                // Events are turned back on, and ResetBindings(false) makes the grid reread the
                // list once without a schema change.
                bindingSource.ResetBindings(false);
            }
		}
        #endregion

        #region TuneButtons, SaveSettings, RestoreSettings

        private void TuneButtons()
        {
            string filterStatus = DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(this.referencedDataGridView);
            // The "show all" link is visible only while some filter is active, meaning the filter
            // status text is not empty.
            this.showAllLabel.Visible = !string.IsNullOrEmpty(filterStatus);
				
			if (this.ReadOnly)
			{
				// Go-to and properties need exactly one selected row, and the report needs at
				// least one row.
				this.goToObjectButton.Enabled = this.propertiesButton.Enabled = this.referencedDataGridView.SelectedRows.Count == 1;
				this.reportButton.Enabled = this.referencedDataGridView.RowCount > 0;
                this.manageLinksButton.Enabled = true;
			}
			else
			{
				this.goToObjectButton.Enabled = this.propertiesButton.Enabled = 
                        this.reportButton.Enabled = this.manageLinksButton.Enabled = false;
			}
		}

        private void SaveSettings()
        {
            this.gridViewColumnWidthMaintainer.Save(this.referencedDataGridView.Columns);
            var settingsData = this.gridViewColumnWidthMaintainer.Data;
            // The stored value is overwritten only when the maintainer produces data, so an empty
            // result keeps the earlier widths. The settings are saved either way.
            if (!string.IsNullOrEmpty(settingsData))
            {
                Properties.Settings.Default.Tags4TagForm_DataGridViews_Columns = settingsData;
            }

            Properties.Settings.Default.Save();
        }

        private void RestoreSettings()
        {
            // The stored data must be loaded into the maintainer before Restore can apply it.
            this.gridViewColumnWidthMaintainer.Data = Properties.Settings.Default.Tags4TagForm_DataGridViews_Columns;
            this.gridViewColumnWidthMaintainer.Restore(this.referencedDataGridView.Columns);
        }

        #endregion

        #region Fields

        private static readonly Color dimmedRowForeColor = Color.FromKnownColor(KnownColor.GrayText);
        private static readonly Color addedRowForeColor = Color.FromKnownColor(KnownColor.Blue);
        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(Tags4TagForm));

        /// <summary>
        /// This is the script expression evaluated in VisibilityCheck to decide whether the page is
        /// shown.
        /// </summary>
        public const string PageVisibilityCheckScriptName = "AMMTags4TagPageIsVisible";

		private readonly ITags4TagFormPresenter presenter;

		/// <summary>
		/// It carries saved widths between RestoreSettings, Shown and SaveSettings through its Data
		/// string.
		/// </summary>
		private DataGridViewColumnWidthMaintainer gridViewColumnWidthMaintainer = new DataGridViewColumnWidthMaintainer();

        #endregion
    }
}
