/*
 * The form is a view over an ILinkManagerPresenter. It binds two virtual-mode grids to the
 * presenter's search-result and referenced-document tables, passes the search fields to the
 * presenter, and asks it to link the selected search results or unlink the selected referenced
 * rows. Rows are filled lazily: each table gets an extra hidden FormPopulated column, and the
 * first time a row's status cell is requested the matching presenter populates that row. Selection
 * changes and rebinds all go through TuneButtons, which decides which buttons and labels are live.
 * Column widths are mirrored between the two grids by column name, and with the search fields and
 * window geometry they are saved to application settings on close and restored at construction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.UICommon;
using System.Drawing;
using FenveTor.AssetManagement.Settings;
using FenveTor.AssetManagement.Common;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    using FenveTor.AssetManagement.UI.WhereUsed.Properties;

    public partial class ManageWhereUsedForm : Form
    {
        #region Static (Private)
        /// <summary>
        /// Fore color for rows whose unlinkable or linkable column carries a column error, so rows
        /// that cannot be acted on look greyed out.
        /// </summary>
        private static readonly Color dimmedRowForeColor = Color.FromKnownColor(KnownColor.GrayText);

        /// <summary>
        /// Fore color for referenced rows whose just-linked flag is true, so links made in this
        /// session stand out from older ones.
        /// </summary>
        private static readonly Color newlyLinkedRowForeColor = Color.FromKnownColor(KnownColor.Blue);

        private static readonly ILog logger = LogManager.GetLogger(typeof(ManageWhereUsedForm));
        #endregion

        #region Fields
        /// <summary>
        /// The only source of data and rules for the form; every grid, button state and link action
        /// goes through it, and the constructor rejects null.
        /// </summary>
        private readonly ILinkManagerPresenter formPresenter;

        /// <summary>
        /// Holds the saved column layout of the referenced grid; it is written by
        /// SyncGridColumnsWidth and SaveSettings and loaded by RestoreSettings.
        /// </summary>
        private readonly DataGridViewColumnWidthMaintainer referencedColumnWidthMaintainer =
            new DataGridViewColumnWidthMaintainer();

        /// <summary>
        /// Same as the referenced maintainer, but for the search-result grid.
        /// </summary>
        private readonly DataGridViewColumnWidthMaintainer foundColumnWidthMaintainer =
            new DataGridViewColumnWidthMaintainer();

        /// <summary>
        /// Re-entrancy guard for SyncGridColumnsWidth. While it is true, width changes are not
        /// mirrored to the other grid; it is set during InitializeComponent, during RestoreSettings
        /// and while a mirror is in progress.
        /// </summary>
        private bool lockColumnWidthSynchronization;

        /// <summary>
        /// Per-row marker added to the presenter's referenced table: DBNull means the row has not
        /// been populated yet, true means PopulateRow has already been attempted.
        /// </summary>
        private readonly DataColumn referencedFormPopulatedDataColumn;

        /// <summary>
        /// Same marker for the presenter's search-result table.
        /// </summary>
        private readonly DataColumn foundFormPopulatedDataColumn;
        #endregion

        public ManageWhereUsedForm(ILinkManagerPresenter formPresenter)
        {
            // Checked before InitializeComponent's result is used, because almost every later line
            // reads the presenter.
            if (formPresenter == null)
            {
                throw new ArgumentNullException("formPresenter");
            }

            // Adding the designer's status image columns can raise ColumnWidthChanged; with the
            // lock set, SyncGridColumnsWidth ignores these setup-time widths.
            lockColumnWidthSynchronization = true;
            try
            {
                InitializeComponent();
            }
            finally
            {
                lockColumnWidthSynchronization = false;
            }

            // Users without the edit privilege still see the form; the title gets a note, and
            // TuneButtons keeps both link buttons disabled for them.
            this.formPresenter = formPresenter;
            if (!formPresenter.UserIsPrivilegedToEditLinks)
            {
                Text += " (" + AssetManagement_UI_WhereUsed.WhereUsedForm_TitleMessage_UserHasNotEditPrivilege + ")";
            }

            // Turning on column generation after InitializeComponent lets the grid add one column
            // per table column once the DataSource is set; each addition runs the ColumnAdded
            // handler, which copies the caption and applies the Hidden flag.
            referencedDataGridView.AutoGenerateColumns = true;
            referencedBindingSource.DataSource = formPresenter.ReferencedDocumentSetPresenter.Data;
            referencedStatusImageColumn.Image = AssetManagement_UI_Common.Document_Regular_img;
            // The marker column is created per form and added to the presenter's own table. A
            // second form built over the same presenter tables would hit the existing
            // "FormPopulated" name, and DataColumnCollection.Add rejects duplicate names.
            referencedFormPopulatedDataColumn = new DataColumn("FormPopulated", typeof (bool));
            // Marked Hidden so the grid column generated for it is made invisible by the
            // ColumnAdded handler.
            referencedFormPopulatedDataColumn.ExtendedProperties["Hidden"] = true;
            formPresenter.ReferencedDocumentSetPresenter.Data.Columns.Add(referencedFormPopulatedDataColumn);

            foundDataGridView.AutoGenerateColumns = true;
            foundBindingSource.DataSource = formPresenter.SearchResultPresenter.Data;
            foundStatusImageColumn.Image = AssetManagement_UI_Common.Document_Regular_img;
            foundFormPopulatedDataColumn = new DataColumn("FormPopulated", typeof (bool));
            foundFormPopulatedDataColumn.ExtendedProperties["Hidden"] = true;
            formPresenter.SearchResultPresenter.Data.Columns.Add(foundFormPopulatedDataColumn);

            // Exactly one of the two scope labels is shown, depending on the presenter's search
            // scope.
            globalSearchScopeLabel.Visible = formPresenter.SearchScopeIsGlobal;
            descriptionSearchScopeLabel.Visible = !formPresenter.SearchScopeIsGlobal;

            // The combo box must be filled before RestoreSettings, which looks up the saved
            // document type among these items with FindStringExact.
            documentTypeComboBox.DataSource = formPresenter.GetDocumentTypeValues();

            referencedItemCounterLabel.Text = string.Empty;
            foundItemCounterLabel.Text = string.Empty;

            // Must be set before TuneButtons, which reads it to show and initialise the filtering
            // check box.
            _WelvarelMode = IniSettingsHelper.IsWelvarelApwf();

            TuneButtons();

            RestoreSettings();
        }

        /// <summary>
        /// Called from FormClosing, so it runs on every close, including a close through the Cancel
        /// button.
        /// </summary>
        private void SaveSettings()
        {
            Settings.Default.SearchParameter_DocumentName = documentNameTextBox.Text;
            Settings.Default.SearchParameter_Description = descriptionTextBox.Text;
            // Stored as the item's text so RestoreSettings can find it again with FindStringExact;
            // with no selection, null is stored.
            Settings.Default.SearchParameter_DocumentType =
                (documentTypeComboBox.SelectedItem != null) ? documentTypeComboBox.SelectedItem.ToString() : null;

            // The maintainer gathers the current widths into its Data string. An empty result is
            // not written, so the layout saved earlier is kept.
            referencedColumnWidthMaintainer.Save(referencedDataGridView.Columns);
            string referencedColumnsState = referencedColumnWidthMaintainer.Data;
            if (!string.IsNullOrEmpty(referencedColumnsState))
            {
                Settings.Default.LinkManagerForm_ReferencedDataGridViews_Columns = referencedColumnsState;
            }

            foundColumnWidthMaintainer.Save(foundDataGridView.Columns);
            string foundColumnsState = foundColumnWidthMaintainer.Data;
            if (!string.IsNullOrEmpty(foundColumnsState))
            {
                Settings.Default.LinkManagerForm_FoundDataGridViews_Columns = foundColumnsState;
            }

            Settings.Default.LinkManagerForm_Location = Location;
            Settings.Default.LinkManagerForm_Size = Size;
            // Persists all the values assigned above in one write.
            Settings.Default.Save();
        }

        private void RestoreSettings()
        {
            // A zero width or height means no geometry was ever saved, so the window keeps its
            // designer size and position.
            if (Settings.Default.LinkManagerForm_Size.Height != 0 && Settings.Default.LinkManagerForm_Size.Width != 0)
            {
                Point point = Settings.Default.LinkManagerForm_Location;
                Size size = Settings.Default.LinkManagerForm_Size;
                // Clamps the saved bounds to the current screen's working area. Example with a
                // working area from 0 to 1920: X=1500 and width 800 gives 2300 > 1920, so X moves
                // to 0 and the width stays 800. X=100 and width 2500 also moves X to 0, and then
                // the width is cut to 1920 - 0 = 1920.
                Rectangle workingArea = Screen.GetWorkingArea(this);
                if (point.X < workingArea.Left || point.X + size.Width > workingArea.Right)
                {
                    point = new Point(workingArea.Left, point.Y);
                }
                if (point.Y < workingArea.Top || point.Y + size.Height > workingArea.Bottom)
                {
                    point = new Point(point.X, workingArea.Top);
                }
                if (point.X + size.Width > workingArea.Right)
                {
                    size = new Size(workingArea.Right - point.X, size.Height);
                }
                if (point.Y + size.Height > workingArea.Bottom)
                {
                    size = new Size(size.Width, workingArea.Bottom - point.Y);
                }
                Location = point;
                Size = size;
            }
            documentNameTextBox.Text = Settings.Default.SearchParameter_DocumentName;
            descriptionTextBox.Text = Settings.Default.SearchParameter_Description;
            // FindStringExact returns -1 when the saved text is null or no longer among the
            // presenter's document types; the combo box then keeps its default selection.
            int documentTypeIndex = documentTypeComboBox.FindStringExact(Settings.Default.SearchParameter_DocumentType);
            if (documentTypeIndex >= 0)
            {
                documentTypeComboBox.SelectedIndex = documentTypeIndex;
            }
            // Restoring widths changes columns and raises ColumnWidthChanged; the lock stops those
            // changes from being mirrored into the other grid and overwriting its own saved
            // widths.
            lockColumnWidthSynchronization = true;
            try
            {
                referencedColumnWidthMaintainer.Data = Settings.Default.LinkManagerForm_ReferencedDataGridViews_Columns;
                referencedColumnWidthMaintainer.Restore(referencedDataGridView.Columns);
                foundColumnWidthMaintainer.Data = Settings.Default.LinkManagerForm_FoundDataGridViews_Columns;
                foundColumnWidthMaintainer.Restore(foundDataGridView.Columns);
            }
            finally
            {
                lockColumnWidthSynchronization = false;
            }
        }

        private bool _WelvarelMode;

        /// <summary>
        /// Recomputes every state that depends on the ini settings, the filters, fetch progress,
        /// the user's privilege and the current selections. It runs on every selection change and
        /// data-binding completion in either grid, so it must stay cheap and free of side effects
        /// on the data.
        /// </summary>
        private void TuneButtons()
        {
            // When the ini value is true this changes Checked and so raises CheckedChanged, which
            // writes the value back through RegistryHelper.
            if (_WelvarelMode)
            {
                chkEnableFiltering.Checked = IniSettingsHelper.GetUseAdditionalFiltering();
            }

            // A forced filter, or a user who may not change it, locks the box. Otherwise it is
            // editable only in _WelvarelMode, and outside that mode it is hidden as well.
            if (IniSettingsHelper.IsForceEnableFiltering() || !IniSettingsHelper.UserCanModifyAdditionalFiltering())
            {
                chkEnableFiltering.Enabled = false;
            }
            else
            {
                chkEnableFiltering.Enabled = _WelvarelMode;
            }

            chkEnableFiltering.Visible = _WelvarelMode;


            // A non-empty filter status means a column filter is active, so the matching "show
            // all" link label is shown to clear it.
            string referencedFilterStatus =
                DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(referencedDataGridView);
            showAllReferencedLabel.Visible = !string.IsNullOrEmpty(referencedFilterStatus);

            string foundFilterStatus =
                DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(foundDataGridView);
            showAllFoundLabel.Visible = !string.IsNullOrEmpty(foundFilterStatus);

            // Fetching stops being offered once the presenter reports that every search result has
            // been fetched.
            nextButton.Enabled = !formPresenter.SearchResultPresenter.AllFetched;

            bool linkEditIsAllowed = formPresenter.UserIsPrivilegedToEditLinks;
            // The rows behind the selection are handed to the presenter, which decides whether
            // they may be unlinked. Selected grid rows without a DataRowView behind them are
            // skipped.
            if (referencedDataGridView.SelectedRows.Count < 1 || !linkEditIsAllowed)
            {
                removeLinkButton.Enabled = false;
            }
            else
            {
                var list = new List<DataRow>(referencedDataGridView.SelectedRows.Count);
                foreach (DataGridViewRow row in referencedDataGridView.SelectedRows)
                {
                    var rowView = row.DataBoundItem as DataRowView;
                    if (rowView != null)
                    {
                        list.Add(rowView.Row);
                    }
                }
                removeLinkButton.Enabled = formPresenter.UnlinkingAvailable(list);
            }

            // Mirrors the remove-button logic for the search-result grid, asking the presenter
            // whether the selection can be linked. The double-click handler reuses this decision
            // through createLinkButton.Enabled.
            if (foundDataGridView.SelectedRows.Count < 1 || !linkEditIsAllowed)
            {
                createLinkButton.Enabled = false;
            }
            else
            {
                var list = new List<DataRow>(foundDataGridView.SelectedRows.Count);
                foreach (DataGridViewRow row in foundDataGridView.SelectedRows)
                {
                    var rowView = row.DataBoundItem as DataRowView;
                    if (rowView != null)
                    {
                        list.Add(rowView.Row);
                    }
                }
                createLinkButton.Enabled = formPresenter.SelectionIsLinkable(list);
            }
        }

        /// <summary>
        /// Shows the selected count and the total row count, for example 3 and 40, through a
        /// resource format string. With no selection the label is cleared.
        /// </summary>
        private void RefreshReferencedItemCounterLabel()
        {
            referencedItemCounterLabel.Text = (referencedDataGridView.SelectedRows.Count > 0)
                ? string.Format(
                    AssetManagement_UI_WhereUsed.ManageWhereUsedForm_LaberMessage_NItemsSelected,
                    referencedDataGridView.SelectedRows.Count,
                    referencedDataGridView.Rows.Count)
                : string.Empty;
        }

        private void RefreshFoundItemCounterLabel()
        {
            foundItemCounterLabel.Text = (foundDataGridView.SelectedRows.Count > 0)
                ? string.Format(
                    AssetManagement_UI_WhereUsed.ManageWhereUsedForm_LaberMessage_NItemsSelected,
                    foundDataGridView.SelectedRows.Count,
                    foundDataGridView.Rows.Count)
                : string.Empty;
        }

        /// <summary>
        /// Mirrors a width change to the column with the same Name in the other grid and records
        /// both widths in their maintainers. Setting relatedColumn.Width raises ColumnWidthChanged
        /// on the other grid, which calls back into this method; the lock makes that nested call
        /// return at once instead of bouncing back and forth.
        /// </summary>
        private void SyncGridColumnsWidth(DataGridViewColumn changedColumn)
        {
            if(!lockColumnWidthSynchronization)
            {
                lockColumnWidthSynchronization = true;
                try
                {
                    // Chooses the maintainer that belongs to the grid owning the changed column;
                    // every column not in the referenced grid is treated as belonging to the found
                    // grid.
                    DataGridViewColumnWidthMaintainer sourceWidthMaintainer =
                        (ReferenceEquals(changedColumn.DataGridView, referencedDataGridView))
                            ? referencedColumnWidthMaintainer
                            : foundColumnWidthMaintainer;
                    sourceWidthMaintainer.Save(changedColumn);

                    DataGridViewColumn relatedColumn =
                        (ReferenceEquals(changedColumn.DataGridView, referencedDataGridView))
                            ? foundDataGridView.Columns[changedColumn.Name]
                            : referencedDataGridView.Columns[changedColumn.Name];
                    // Columns that exist in only one grid, such as those generated from a column
                    // only one table has, are skipped.
                    if (relatedColumn != null)
                    {
                        relatedColumn.Width = changedColumn.Width;
                        DataGridViewColumnWidthMaintainer relatedWidthMaintainer =
                            (ReferenceEquals(relatedColumn.DataGridView, referencedDataGridView))
                                ? referencedColumnWidthMaintainer
                                : foundColumnWidthMaintainer;
                        relatedWidthMaintainer.Save(relatedColumn);
                    }
                }
                finally
                {
                    lockColumnWidthSynchronization = false;
                }
            }
        }

        /// <summary>
        /// Sends the selected search-result rows to the presenter's Link. The nested finally blocks
        /// restore list-change events on both binding sources even when Link throws, and
        /// ResetBindings(false) then redraws each grid once with its schema unchanged. Errors are
        /// logged and shown in a message box instead of being rethrown.
        /// </summary>
        private void LinkSelectedObjects()
        {
            var cursor = Cursor;
            Cursor = Cursors.WaitCursor;
            try
            {
                referencedBindingSource.RaiseListChangedEvents = false;
                try
                {
                    foundBindingSource.RaiseListChangedEvents = false;
                    try
                    {
                        var selectedFoundSet =
                            new List<DataRow>(
                                foundDataGridView.SelectedRows.Count);
                        foreach (DataGridViewRow foundRow in foundDataGridView.SelectedRows)
                        {
                            var rowView = foundRow.DataBoundItem as DataRowView;
                            if (rowView != null)
                            {
                                selectedFoundSet.Add(rowView.Row);
                            }
                        }
                        // With an empty selection, Link is not called, but both grids are still
                        // reset and refreshed.
                        if (selectedFoundSet.Count > 0)
                        {
                            formPresenter.Link(selectedFoundSet);
                        }
                    }
                    finally
                    {
                        foundBindingSource.RaiseListChangedEvents = true;
                        foundBindingSource.ResetBindings(false);
                    }
                }
                finally
                {
                    referencedBindingSource.RaiseListChangedEvents = true;
                    referencedBindingSource.ResetBindings(false);
                }
            }
            catch(Exception error)
            {
                logger.Error(AssetManagement_UI_WhereUsed.ManageWhereUsedForm_ErrorMessage_UnableToCreateLinks, error);
                MessageBox.Show(
                    ExceptionMessageBuilder.GetMessageWithInner(
                        AssetManagement_UI_WhereUsed.ManageWhereUsedForm_ErrorMessage_UnableToCreateLinks, error),
                    AssetManagement_UI_WhereUsed.Error,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
            finally
            {
                // Repaints both grids so the status images and colors computed in the cell events
                // reflect the new link state.
                foundDataGridView.Refresh();
                referencedDataGridView.Refresh();
                Cursor = cursor;
            }
        }

        /// <summary>
        /// Works like LinkSelectedObjects, but reads the selection from the referenced grid, calls
        /// UnLink on the presenter, and suspends and resets only the referenced binding source.
        /// </summary>
        private void UnlinkSelectedObjects()
        {
            var cursor = Cursor;
            Cursor = Cursors.WaitCursor;
            try
            {
                referencedBindingSource.RaiseListChangedEvents = false;
                try
                {
                    var selectedReferencedSet =
                        new List<DataRow>(
                            foundDataGridView.SelectedRows.Count);
                    foreach (DataGridViewRow referencedRow in referencedDataGridView.SelectedRows)
                    {
                        var rowView = referencedRow.DataBoundItem as DataRowView;
                        if (rowView != null)
                        {
                            selectedReferencedSet.Add(rowView.Row);
                        }
                    }
                    if (selectedReferencedSet.Count > 0)
                    {
                        formPresenter.UnLink(selectedReferencedSet);
                    }
                }
                finally
                {
                    referencedBindingSource.RaiseListChangedEvents = true;
                    referencedBindingSource.ResetBindings(false);
                }
            }
            catch(Exception error)
            {
                logger.Error(AssetManagement_UI_WhereUsed.ManageWhereUsedForm_ErrorMessage_UnableToRemoveLinks, error);
                MessageBox.Show(
                    ExceptionMessageBuilder.GetMessageWithInner(
                        AssetManagement_UI_WhereUsed.ManageWhereUsedForm_ErrorMessage_UnableToRemoveLinks, error),
                    AssetManagement_UI_WhereUsed.Error,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
            finally
            {
                referencedDataGridView.Refresh();
                Cursor = cursor;
            }
        }

        /// <summary>
        /// Populates a referenced row on demand. Because the marker is set in finally, a row whose
        /// PopulateRow throws is still marked and is not tried again on each repaint; the exception
        /// still propagates to the caller.
        /// </summary>
        private void PopulateReferencedRow(DataRow dataRow)
        {
            if (dataRow == null)
            {
                throw new ArgumentNullException("dataRow");
            }
            if (dataRow.IsNull(referencedFormPopulatedDataColumn))
            {
                try
                {
                    formPresenter.ReferencedDocumentSetPresenter.PopulateRow(dataRow);
                }
                finally
                {
                    dataRow[referencedFormPopulatedDataColumn] = true;
                }
            }
        }

        /// <summary>
        /// Same lazy population for search-result rows, through the search-result presenter.
        /// </summary>
        private void PopulateFoundRow(DataRow dataRow)
        {
            if (dataRow == null)
            {
                throw new ArgumentNullException("dataRow");
            }

            if (dataRow.IsNull(foundFormPopulatedDataColumn))
            {
                try
                {
                    formPresenter.SearchResultPresenter.PopulateRow(dataRow);
                }
                finally
                {
                    dataRow[foundFormPopulatedDataColumn] = true;
                }
            }
        }

        // ReSharper disable InconsistentNaming
        private void referencedDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
        {
            // Only columns generated from the table have a DataPropertyName to look up; the
            // designer's status image column skips this and only gets the filter header.
            if (e.Column.IsDataBound)
            {
                DataColumn dataColumn =
                    formPresenter.ReferencedDocumentSetPresenter.Data.Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = dataColumn.Caption;
                // A column is hidden only when its Hidden extended property exists and is true;
                // the property must hold a bool, or the cast throws.
                e.Column.Visible = !dataColumn.ExtendedProperties.Contains("Hidden")
                                   || !((bool) dataColumn.ExtendedProperties["Hidden"]);
            }
            // Every column, bound or not, gets an auto-filter header cell wrapped around its
            // existing one; GetFilterStatus and RemoveFilter work through these cells.
            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
        }

        private void referencedDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            SyncGridColumnsWidth(e.Column);
        }

        /// <summary>
        /// In virtual mode the grid asks here for values of cells it cannot read from the binding,
        /// which in practice is the status image column. This is also the hook that populates a row
        /// lazily the first time it is requested.
        /// </summary>
        private void referencedDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            int index = e.RowIndex;
            int columnIndex = e.ColumnIndex;
            // Row indexes outside the binding source are ignored, since the grid can ask for rows
            // the source no longer has.
            if (index < 0 || index >= referencedBindingSource.Count)
            {
                return;
            }
            DataRow dataRow = ((DataRowView)referencedBindingSource[index]).Row;
            PopulateReferencedRow(dataRow);
            if (columnIndex == referencedStatusImageColumn.Index)
            {
                // Assumes the presenter's just-linked column holds a bool for every row; a DBNull
                // there would make the cast throw. A just-linked row takes priority over an
                // unlinkable one; a row that is neither leaves the value null, and CellFormatting
                // then substitutes the column's regular image.
                if ((bool)dataRow[formPresenter.ReferencedJustNowLinkedColumn])
                {
                    e.Value = AssetManagement_UI_Common.Document_Added_img;
                }
                else if (dataRow.GetColumnError(formPresenter.ReferencedUnlinkableColumn).Length > 0)
                {
                    e.Value = AssetManagement_UI_Common.Document_Grayed_img;
                }
            }
        }

        private void referencedDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
            if (e.ColumnIndex == referencedStatusImageColumn.Index && e.Value == null) e.Value = referencedStatusImageColumn.Image;
            // The row checks below apply to every column, so the whole row is colored, not only
            // the status cell.
            int index = e.RowIndex;
            if (index < 0 || index >= referencedBindingSource.Count)
            {
                return;
            }
            
            var dataRowView = referencedBindingSource[index] as DataRowView;
            if (dataRowView == null)
            {
                return;
            }

            DataRow dataRow = dataRowView.Row;

            // Same priority as in CellValueNeeded: blue for a just-linked row, otherwise grey for
            // a row with an unlinkable column error.
            if ((bool)dataRow[formPresenter.ReferencedJustNowLinkedColumn])
            {
                e.CellStyle.ForeColor = newlyLinkedRowForeColor;
            }
            else if (dataRow.GetColumnError(formPresenter.ReferencedUnlinkableColumn).Length > 0)
            {
                e.CellStyle.ForeColor = dimmedRowForeColor;
            }
        }

        /// <summary>
        /// Puts the presenter's reason why a row cannot be unlinked on the status cell as its error
        /// text, which the grid displays with the cell.
        /// </summary>
        private void referencedDataGridView_CellErrorTextNeeded(object sender, DataGridViewCellErrorTextNeededEventArgs e)
        {
            int index = e.RowIndex;
            int columnIndex = e.ColumnIndex;
            if (index < 0 || index >= referencedBindingSource.Count)
            {
                return;
            }
            if (columnIndex == referencedStatusImageColumn.Index)
            {
                string errorText =
                    ((DataRowView) referencedBindingSource[index]).Row.
                        GetColumnError(formPresenter.ReferencedUnlinkableColumn);
                if (!string.IsNullOrEmpty(errorText))
                {
                    e.ErrorText = errorText;
                }
            }
        }

        /// <summary>
        /// Refreshes the count label and the button states whenever the selection changes.
        /// </summary>
        private void referencedDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            RefreshReferencedItemCounterLabel();
            TuneButtons();
        }

        /// <summary>
        /// Runs again after each rebind, for example after the ResetBindings calls in the link and
        /// unlink methods, because rows and selection may have changed.
        /// </summary>
        private void referencedDataGridView_DataBindingComplete(
            object sender, DataGridViewBindingCompleteEventArgs e)
        {
            RefreshReferencedItemCounterLabel();
            TuneButtons();
        }

        /// <summary>
        /// Clears every auto-filter on the referenced grid, the action offered by the label that
        /// TuneButtons shows only while a filter is active.
        /// </summary>
        private void labShowAllCurrent_LinkClicked(
            object sender, LinkLabelLinkClickedEventArgs e)
        {
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(referencedDataGridView);
        }

        private void foundDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
        {
            if (e.Column.IsDataBound)
            {
                DataColumn dataColumn = formPresenter.SearchResultPresenter.Data.Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = dataColumn.Caption;
                e.Column.Visible = !dataColumn.ExtendedProperties.Contains("Hidden")
                                   || !((bool) dataColumn.ExtendedProperties["Hidden"]);
            }
            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
        }

        private void foundDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            SyncGridColumnsWidth(e.Column);
        }

        /// <summary>
        /// Same lazy population as the referenced grid. Here only an error on the linkable column
        /// changes the status image, to the greyed one; otherwise CellFormatting supplies the
        /// regular image.
        /// </summary>
        private void foundDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            int index = e.RowIndex;
            int columnIndex = e.ColumnIndex;
            if (index < 0 || index >= foundBindingSource.Count)
            {
                return;
            }
            DataRow dataRow = ((DataRowView) foundBindingSource[index]).Row;
            PopulateFoundRow(dataRow);
            if (columnIndex == foundStatusImageColumn.Index
                && dataRow.GetColumnError(formPresenter.SearchResultLinkableColumn).Length > 0)
            {
                e.Value = AssetManagement_UI_Common.Document_Grayed_img;
            }
        }

        /// <summary>
        /// Shows the presenter's reason why a search-result row cannot be linked, placed on the
        /// status cell.
        /// </summary>
        private void foundDataGridView_CellErrorTextNeeded(object sender, DataGridViewCellErrorTextNeededEventArgs e)
        {
            int index = e.RowIndex;
            int columnIndex = e.ColumnIndex;
            if (index < 0 || index >= foundBindingSource.Count)
            {
                return;
            }
            if (columnIndex == foundStatusImageColumn.Index)
            {
                string errorText =
                    ((DataRowView) foundBindingSource[index]).Row.
                        GetColumnError(formPresenter.SearchResultLinkableColumn);
                if (!string.IsNullOrEmpty(errorText))
                {
                    e.ErrorText = errorText;
                }
            }
        }

        /// <summary>
        /// Dims the whole row when its linkable column carries an error. Unlike the referenced
        /// handler this casts directly, so it assumes every item in the binding source is a
        /// DataRowView.
        /// </summary>
        private void foundDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
            if (e.ColumnIndex == foundStatusImageColumn.Index && e.Value == null) e.Value = foundStatusImageColumn.Image;
            int index = e.RowIndex;
            if (index < 0 || index >= foundBindingSource.Count)
            {
                return;
            }
            DataRow dataRow = ((DataRowView) foundBindingSource[index]).Row;
            if (dataRow.GetColumnError(formPresenter.SearchResultLinkableColumn).Length > 0)
            {
                e.CellStyle.ForeColor = dimmedRowForeColor;
            }
        }

        /// <summary>
        /// Keeps the counter and the create-link button in step with the selection.
        /// </summary>
        private void foundDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            RefreshFoundItemCounterLabel();
            TuneButtons();
        }

        /// <summary>
        /// Runs after each search, fetch or link reset, so the next button follows the presenter's
        /// AllFetched flag.
        /// </summary>
        private void foundDataGridView_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            RefreshFoundItemCounterLabel();
            TuneButtons();
        }

        private void foundDataGridView_CellMouseDoubleClick(
            object sender, DataGridViewCellMouseEventArgs e)
        {
            // A row index of -1 is the column header, so header double-clicks do not link. The
            // button's Enabled state carries TuneButtons' privilege and linkability checks.
            if (e.RowIndex >= 0 && createLinkButton.Enabled)
            {
                LinkSelectedObjects();
            }
        }

        /// <summary>
        /// Clears every auto-filter on the search-result grid.
        /// </summary>
        private void labShowAllFound_LinkClicked(
            object sender, LinkLabelLinkClickedEventArgs e)
        {
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(foundDataGridView);
        }

        /// <summary>
        /// Pushes the three search fields into the presenter, runs a fresh query and loads the
        /// first batch. List-change events are suspended while the table is rebuilt, then one
        /// ResetBindings redraws the grid.
        /// </summary>
        private void findButton_Click(object sender, EventArgs e)
        {
            var cursor = Cursor;
            Cursor = Cursors.WaitCursor;
            try
            {
                foundBindingSource.RaiseListChangedEvents = false;
                try
                {
                    formPresenter.DocumentName4Search = documentNameTextBox.Text;
                    formPresenter.Description4Search = descriptionTextBox.Text;
                    formPresenter.DocumentTypeDisplayName4Search = documentTypeComboBox.Text;

                    // Additional filtering is applied only when IsWelvarelApwf is true; otherwise
                    // false is passed whatever the check box shows.
                    var userFilt = (IniSettingsHelper.IsWelvarelApwf()? chkEnableFiltering.Checked: false);
                    formPresenter.SearchResultPresenter.SetAdditionalFiltering(userFilt);
                    
                    formPresenter.SearchResultPresenter.RefreshData();
                    // RefreshData alone may leave the table without fetched rows, so the first
                    // batch is fetched here unless the presenter already reports everything
                    // fetched.
                    if (!formPresenter.SearchResultPresenter.AllFetched)
                    {
                        formPresenter.SearchResultPresenter.FetchNext();
                    }
                }
                finally
                {
                    foundBindingSource.RaiseListChangedEvents = true;
                    foundBindingSource.ResetBindings(false);
                }
            }
            catch(Exception error)
            {
                logger.Error(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_SearchFailed, error);
                MessageBox.Show(
                    ExceptionMessageBuilder.GetMessageWithInner(
                        AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_SearchFailed, error),
                    AssetManagement_UI_WhereUsed.Error,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
            finally
            {
                Cursor = cursor;
            }
        }

        /// <summary>
        /// Appends the next batch of results to the existing table; the button is disabled by
        /// TuneButtons once AllFetched is true.
        /// </summary>
        private void nextButton_Click(object sender, EventArgs e)
        {
            var cursor = Cursor;
            Cursor = Cursors.WaitCursor;
            try
            {
                foundBindingSource.RaiseListChangedEvents = false;
                try
                {
                    formPresenter.SearchResultPresenter.FetchNext();
                }
                finally
                {
                    foundBindingSource.RaiseListChangedEvents = true;
                    foundBindingSource.ResetBindings(false);
                }
            }
            catch(Exception error)
            {
                logger.Error(AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_SearchFailed, error);
                MessageBox.Show(
                    ExceptionMessageBuilder.GetMessageWithInner(
                        AssetManagement_UI_WhereUsed.WhereUsedForm_ErrorMessage_SearchFailed, error),
                    AssetManagement_UI_WhereUsed.Error,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
            finally
            {
                Cursor = cursor;
            }
        }

        private void createLinkButton_Click(object sender, EventArgs e)
        {
            LinkSelectedObjects();
        }

        private void removeLinkButton_Click(object sender, EventArgs e)
        {
            UnlinkSelectedObjects();
        }

        /// <summary>
        /// Saving in FormClosing covers every way the form is closed, including the Cancel button
        /// and the window's close box.
        /// </summary>
        private void ManageWhereUsedForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            SaveSettings();
        }

        /// <summary>
        /// Writes the new check state through RegistryHelper straight away, including changes made
        /// by TuneButtons during construction; findButton_Click reads the check box itself for each
        /// search.
        /// </summary>
        private void chkEnableFiltering_CheckedChanged(object sender, EventArgs e)
        {
            RegistryHelper.SetUseAdditionalFilteringValue(chkEnableFiltering.Checked);
        }
        // ReSharper restore InconsistentNaming
    }
}
