/*
 * Runs a two-grid dialog that links objects to tags: the lower grid shows the items already
 * referenced and the upper grid shows search results, both bound to DataTables owned by an
 * ILinkManagerPresenter. Both grids run in virtual mode, so rows are filled lazily on first paint
 * through the presenter's PopulateRow, and the status icon, colour and error text are derived per
 * cell from presenter columns. Button and command handlers call the presenter while binding
 * notifications are suppressed, then rebind once. Column widths are mirrored between the two grids
 * by name, and window geometry, search fields and widths are saved on close and restored on open.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UI.Tags.Properties;
using FenveTor.AssetManagement.UICommon;
using DataGridViewAutoFilter;
using log4net;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UI.Tags
{
   using Settings = Properties.Settings;

   /// <summary>
   /// Dialog that holds no link data of its own; every row, rule and permission comes from the
   /// presenter passed to the constructor.
   /// </summary>
   public class ManageTagsForm : Form
   {
      /// <summary>
      /// Fore colour for rows whose status column carries an error, in both grids.
      /// </summary>
      private static readonly Color dimmedRowForeColor = Color.FromKnownColor(KnownColor.GrayText);
      /// <summary>
      /// Fore colour for referenced rows the presenter flags as just linked; it takes precedence
      /// over the dimmed colour.
      /// </summary>
      private static readonly Color newlyLinkedRowForeColor = Color.FromKnownColor(KnownColor.Blue);
      private static readonly ILog logger = LogManager.GetLogger(typeof(ManageTagsForm));

      /// <summary>
      /// Presenter that owns both data tables and performs search, link, unlink and object
      /// creation.
      /// </summary>
      private readonly ILinkManagerPresenter formPresenter;
      /// <summary>
      /// Re-entrancy guard for SyncGridColumnsWidth; it is also raised while the designer builds
      /// the grids and while stored widths are restored, so those width changes are not mirrored or
      /// saved.
      /// </summary>
      private bool lockColumnWidthSynchronization;

      /// <summary>
      /// Boolean column added to the referenced table; DBNull means the row has not yet been passed
      /// to PopulateRow.
      /// </summary>
      private readonly DataColumn referencedFormPopulatedDataColumn;
      /// <summary>
      /// Same per-row marker for the search-result table.
      /// </summary>
      private readonly DataColumn foundFormPopulatedDataColumn;

      /// <summary>
      /// Holds the serialized referenced-grid column widths between RestoreSettings,
      /// SyncGridColumnsWidth and SaveSettings.
      /// </summary>
      private DataGridViewColumnWidthMaintainer referencedColumnWidthMaintainer = new DataGridViewColumnWidthMaintainer();
      private DataGridViewColumnWidthMaintainer foundColumnWidthMaintainer = new DataGridViewColumnWidthMaintainer();

      /// <summary>
      /// Rejects a null presenter before anything touches it, then binds both grids, adds the
      /// hidden tracking columns, fills the type list, sets the buttons and applies stored
      /// settings, in that order.
      /// </summary>
      public ManageTagsForm(ILinkManagerPresenter formPresenter)
      {
         if (formPresenter == null)
         {
            throw new ArgumentNullException("formPresenter");
         }

         // Designer code sets column widths, which raise ColumnWidthChanged; with the guard up,
         // SyncGridColumnsWidth returns at once instead of running before the maintainers hold any
         // data.
         lockColumnWidthSynchronization = true;
         try
         {
            InitializeComponent();
         }
         finally { lockColumnWidthSynchronization = false; }

         this.formPresenter = formPresenter;

         // Users without edit privilege get a suffix on the title; TuneButtons disables the
         // editing buttons for them.
         if (!this.formPresenter.UserIsPrivilegedToEditLinks)
             Text = Text + " ("+ AssetManagement_UI_Tags.ManageTagsForm_TitleMessage_UserHasNotEditPrivilege+")";

         // Turned on only now, after the designer added the status image column, so data columns
         // are generated from the presenter's table and pass through the ColumnAdded handler.
         referencedDataGridView.AutoGenerateColumns = true;
         referencedBindingSource.DataSource = formPresenter.ReferencedDocumentSetPresenter.Data;

        referencedStatusImageColumn.Image = AssetManagement_UI_Common.Tag_Regular_img;

         // Setting up a hidden column to track populated rows
         referencedFormPopulatedDataColumn = new DataColumn("FormPopulated", typeof(bool));
         // The ColumnAdded handlers read this Hidden flag and make the generated grid column
         // invisible.
         referencedFormPopulatedDataColumn.ExtendedProperties["Hidden"] = true;
         // Added after the binding source is attached, so the grid picks up the new column through
         // its ColumnAdded handler like any other data column.
         formPresenter.ReferencedDocumentSetPresenter.Data.Columns.Add(referencedFormPopulatedDataColumn);

         foundDataGridView.AutoGenerateColumns = true;
         foundBindingSource.DataSource = formPresenter.SearchResultPresenter.Data;

         foundStatusImageColumn.Image = AssetManagement_UI_Common.Tag_Regular_img;

         // Setting up a hidden column to track populated rows
         foundFormPopulatedDataColumn = new DataColumn("FormPopulated", typeof(bool));
         foundFormPopulatedDataColumn.ExtendedProperties["Hidden"] = true;
         formPresenter.SearchResultPresenter.Data.Columns.Add(foundFormPopulatedDataColumn);

         // Chained assignment: the global-scope label shows when SearchScopeIsGlobal is true, and
         // the description-scope label shows in the opposite case.
         descriptionSearchScopeLabel.Visible = !(globalSearchScopeLabel.Visible = formPresenter.SearchScopeIsGlobal);

         objectTypeComboBox.DataSource = formPresenter.GetObjectIndicationPropertyValues();

         referencedItemCounterLabel.Text = string.Empty;
         foundItemCounterLabel.Text = string.Empty;

         // Runs before RestoreSettings, so button states reflect the empty selection at startup.
         TuneButtons();

         RestoreSettings();
      }

      /// <summary>
      /// Persists settings on every close path, including the Cancel button.
      /// </summary>
      private void ManageTagsForm_FormClosing(object sender, FormClosingEventArgs e)
      {
         SaveSettings();
      }

      /// <summary>
      /// Writes search fields, column widths and window geometry to user settings and flushes them
      /// with a single Save call at the end.
      /// </summary>
      private void SaveSettings()
      {
         Settings.Default.SearchParameter_ObjectNumber = objectNumberTextBox.Text;
         Settings.Default.SearchParameter_Description = descriptionTextBox.Text;
         // A null selection is stored as null; RestoreSettings then finds no exact match and
         // leaves the combo box as it was.
         Settings.Default.SearchParameter_ObjectType = objectTypeComboBox.SelectedItem != null ? objectTypeComboBox.SelectedItem.ToString() : null;

         referencedColumnWidthMaintainer.Save(referencedDataGridView.Columns);
         var referencedDataGridViewsColumns = referencedColumnWidthMaintainer.Data;
         // An empty width string keeps the previously stored value rather than overwriting it.
         if (!string.IsNullOrEmpty(referencedDataGridViewsColumns))
         {
            Settings.Default.LinkManagerForm_ReferencedDataGridViews_Columns = referencedDataGridViewsColumns;
         }

         foundColumnWidthMaintainer.Save(foundDataGridView.Columns);
         var foundDataGridViewsColumns = foundColumnWidthMaintainer.Data;
         if (!string.IsNullOrEmpty(foundDataGridViewsColumns))
         {
            Settings.Default.LinkManagerForm_FoundDataGridViews_Columns = foundDataGridViewsColumns;
         }

         Settings.Default.LinkManagerForm_Location = Location;
         Settings.Default.LinkManagerForm_Size = Size;

         Settings.Default.Save();
      }

      /// <summary>
      /// Reapplies geometry, search fields and column widths stored by SaveSettings; the geometry
      /// is first clamped to the screen that holds the form.
      /// </summary>
      private void RestoreSettings()
      {
         var storedLocation = Settings.Default.LinkManagerForm_Location;
         var storedSize = Settings.Default.LinkManagerForm_Size;

         // A stored size with zero width or height leaves the designer's location and size
         // untouched.
         if ((Settings.Default.LinkManagerForm_Size.Height != 0) && (Settings.Default.LinkManagerForm_Size.Width != 0))
         {
            var newLocation = storedLocation;
            var newSize = storedSize;

            var workingArea = Screen.GetWorkingArea(this);

            // If the window overhangs horizontally it snaps to the left edge. Example: working
            // area 0..1920 wide and 0..1040 high, stored location (1500,100), size 800x600:
            // 1500+800 exceeds 1920, so X becomes 0, while Y stays 100 because 100+600 fits.
            if ((storedLocation.X < workingArea.Left) || (storedLocation.X + storedSize.Width > workingArea.Right))
            {
               newLocation = new Point(workingArea.Left, storedLocation.Y);
            }
            if ((storedLocation.Y < workingArea.Top) || (storedLocation.Y + storedSize.Height > workingArea.Bottom))
            {
               newLocation = new Point(newLocation.X, workingArea.Top);
            }

            // Once the window is moved to the edge, a size that still overflows is cut to the
            // working area. Example: stored (-50,900) with size 2000x300 moves to (0,0), and the
            // width shrinks to 1920 while the height stays 300.
            if (newLocation.X + newSize.Width > workingArea.Right)
            {
               newSize = new Size(workingArea.Right - newLocation.X, newSize.Height);
            }
            if (newLocation.Y + newSize.Height > workingArea.Bottom)
            {
               newSize = new Size(newSize.Width, workingArea.Bottom - newLocation.Y);
            }

            Location = newLocation;
            Size = newSize;
         }

         objectNumberTextBox.Text = Settings.Default.SearchParameter_ObjectNumber;
         descriptionTextBox.Text = Settings.Default.SearchParameter_Description;
         var objectTypeIndex = objectTypeComboBox.FindStringExact(Settings.Default.SearchParameter_ObjectType);
         // FindStringExact returns -1 when the stored type is absent from the presenter's list,
         // and then the current selection is kept.
         if (objectTypeIndex >= 0) objectTypeComboBox.SelectedIndex = objectTypeIndex;

         // Restoring widths raises ColumnWidthChanged; the guard keeps those events from being
         // mirrored into the other grid.
         lockColumnWidthSynchronization = true;
         try
         {
            referencedColumnWidthMaintainer.Data = Settings.Default.LinkManagerForm_ReferencedDataGridViews_Columns;
            referencedColumnWidthMaintainer.Restore(referencedDataGridView.Columns);

            foundColumnWidthMaintainer.Data = Settings.Default.LinkManagerForm_FoundDataGridViews_Columns;
            foundColumnWidthMaintainer.Restore(foundDataGridView.Columns);
         }
         finally { lockColumnWidthSynchronization = false; }
      }

      /// <summary>
      /// Recomputes the visibility and enabled state of every command control; it is called at
      /// startup and after every selection change or data binding completion in either grid.
      /// </summary>
      private void TuneButtons()
      {
         var configurationIsAvailable = IniSettingsHelper.IsWelvarelApwf(null);
         if (configurationIsAvailable)
         {
            // Setting Checked raises CheckedChanged when the value changes, which writes the value
            // back through RegistryHelper.
            chkEnableFiltering.Checked = IniSettingsHelper.GetUseAdditionalFiltering(null,false);

            // The check box is locked when filtering is forced or the user may not change it; it
            // is shown only when IsWelvarelApwf returns true.
            if (IniSettingsHelper.IsForceEnableFiltering() || !IniSettingsHelper.UserCanModifyAdditionalFiltering())
                chkEnableFiltering.Enabled = false;
            else
                chkEnableFiltering.Enabled = configurationIsAvailable;

         }

         // The check box is hidden entirely when IsWelvarelApwf returns false, and
         // findButton_Click then ignores its state.
         chkEnableFiltering.Visible = configurationIsAvailable;

         // "Show All" link labels visibility depends on the existence of applied filters on corresponding DGVs

         var referencedFilterStatus = DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(referencedDataGridView);
         // GetFilterStatus returns a non-empty string only while an auto-filter is applied, so the
         // Show All link appears only when there is something to clear.
         showAllReferencedLabel.Visible = !string.IsNullOrEmpty(referencedFilterStatus);

         var foundFilterStatus = DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(foundDataGridView);
         showAllFoundLabel.Visible = !string.IsNullOrEmpty(foundFilterStatus);

         // Buttons state

         nextButton.Enabled = !formPresenter.SearchResultPresenter.AllFetched;

                // One privilege check gates the new-object, remove-link and create-link buttons.
                var linkEditIsAllowed = formPresenter.UserIsPrivilegedToEditLinks;

         newObjectButton.Enabled = linkEditIsAllowed;

                // With no selection or no privilege, the presenter is not consulted at all.
                if ((referencedDataGridView.SelectedRows.Count < 1) || !linkEditIsAllowed)
                {
                    removeLinkButton.Enabled = false;
                }
                else
                {
                    // Grid rows whose bound item is not a DataRowView are skipped, so the
                    // presenter sees only real data rows.
                    var unbindableDataRows = new List<DataRow>(referencedDataGridView.SelectedRows.Count);

                    foreach (DataGridViewRow row in referencedDataGridView.SelectedRows)
                    {
                        var dataRowView = row.DataBoundItem as DataRowView;
                        if (dataRowView != null)
                        {
                            unbindableDataRows.Add(dataRowView.Row);
                        }
                    }

                    // The presenter decides whether the whole selection can be unlinked; the
                    // button reflects that single answer.
                    removeLinkButton.Enabled = formPresenter.UnlinkingAvailable(unbindableDataRows);
                }

                if ((foundDataGridView.SelectedRows.Count < 1) || !linkEditIsAllowed)
                {
                    createLinkButton.Enabled = false;
                }
                else
                {
                    var linkableDataRows = new List<DataRow>(foundDataGridView.SelectedRows.Count);

                    foreach (DataGridViewRow row in foundDataGridView.SelectedRows)
                    {
                        var dataRowView = row.DataBoundItem as DataRowView;
                        if (dataRowView != null)
                        {
                            linkableDataRows.Add(dataRowView.Row);
                        }
                    }

                    // Also gates double-click linking in foundDataGridView_CellMouseDoubleClick.
                    createLinkButton.Enabled = formPresenter.SelectionIsLinkable(linkableDataRows);
                }
            }

      /// <summary>
      /// Shows the selected and total row counts; with 3 of 40 rows selected the format receives 3
      /// and 40, and with nothing selected the label is blank.
      /// </summary>
      private void RefreshReferencedItemCounterLabel()
      {
         referencedItemCounterLabel.Text = referencedDataGridView.SelectedRows.Count > 0 ?
                                String.Format(AssetManagement_UI_Tags.ManageTagsForm_LaberMessage_NItemsSelected, referencedDataGridView.SelectedRows.Count, referencedDataGridView.Rows.Count) : string.Empty;
      }

      private void RefreshFoundItemCounterLabel()
      {
         foundItemCounterLabel.Text = foundDataGridView.SelectedRows.Count > 0 ?
                          String.Format(AssetManagement_UI_Tags.ManageTagsForm_LaberMessage_NItemsSelected, foundDataGridView.SelectedRows.Count, foundDataGridView.Rows.Count) : string.Empty;
      }

      /// <summary>
      /// Mirrors a width change to the column with the same Name in the other grid and records both
      /// widths in their maintainers.
      /// </summary>
      private void SyncGridColumnsWidth(DataGridViewColumn changedColumn)
      {
         // Setting linkedColumn.Width raises ColumnWidthChanged on the other grid, which calls
         // back here; the guard stops that echo and any loop.
         if (lockColumnWidthSynchronization) { return; }

         lockColumnWidthSynchronization = true;
         try
         {
            var changedColumnMaintainer = changedColumn.DataGridView == referencedDataGridView ? referencedColumnWidthMaintainer : foundColumnWidthMaintainer;
            changedColumnMaintainer.Save(changedColumn);

            // The indexer returns null when the other grid has no column of that name, and then
            // only the changed column's width is saved.
            var linkedColumn = changedColumn.DataGridView == referencedDataGridView ? foundDataGridView.Columns[changedColumn.Name] : referencedDataGridView.Columns[changedColumn.Name];
            if (linkedColumn != null)
            {
               linkedColumn.Width = changedColumn.Width;

               var changedLinkedColumnMaintainer = linkedColumn.DataGridView == referencedDataGridView ? referencedColumnWidthMaintainer : foundColumnWidthMaintainer;
               changedLinkedColumnMaintainer.Save(linkedColumn);
            }
         }
         finally { lockColumnWidthSynchronization = false; }
      }

      #region DGV content manipulation commands

      /// <summary>
      /// Passes the selected search-result rows to the presenter's Link, which can change both
      /// tables, so change notification is paused on both binding sources for the duration.
      /// </summary>
      private void LinkSelectedObjects()
      {
         var mouseCursor = Cursor;
         Cursor = Cursors.WaitCursor;

         try
         {
            // Without pausing, each row change during linking would raise ListChanged and make the
            // grids rebind repeatedly.
            referencedBindingSource.RaiseListChangedEvents = false;
            try
            {
               foundBindingSource.RaiseListChangedEvents = false;
               // The nested finally blocks turn notification back on for both sources even if Link
               // throws, and ResetBindings(false) then rebinds each grid once with an unchanged
               // schema.
               try
               {
                  var linkableDataRows = new List<DataRow>(foundDataGridView.SelectedRows.Count);

                  foreach (DataGridViewRow row in foundDataGridView.SelectedRows)
                  {
                     var dataRowView = row.DataBoundItem as DataRowView;
                     if (dataRowView != null)
                     {
                        linkableDataRows.Add(dataRowView.Row);
                     }
                  }

                  // An empty selection never reaches the presenter.
                  if (linkableDataRows.Count > 0)
                  {
                     formPresenter.Link(linkableDataRows);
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
         catch (Exception ex)
         {
            logger.Error(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_UnableToCreateLinks, ex);
            MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_UnableToCreateLinks, ex),
                            AssetManagement_UI_Tags.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
         }
         finally
         {
            foundDataGridView.Refresh();
            referencedDataGridView.Refresh();

            Cursor = mouseCursor;
         }
      }

      /// <summary>
      /// Same pattern as LinkSelectedObjects, but it reads the selection from the referenced grid
      /// and pauses only the referenced binding source, since UnLink is called with referenced
      /// rows.
      /// </summary>
      private void UnlinkSelectedObjects()
      {
         var mouseCursor = Cursor;
         Cursor = Cursors.WaitCursor;

         try
         {
            referencedBindingSource.RaiseListChangedEvents = false;
            try
            {
               var unbindableDataRows = new List<DataRow>(foundDataGridView.SelectedRows.Count);

               foreach (DataGridViewRow row in referencedDataGridView.SelectedRows)
               {
                  var dataRowView = row.DataBoundItem as DataRowView;
                  if (dataRowView != null)
                  {
                     unbindableDataRows.Add(dataRowView.Row);
                  }
               }

               if (unbindableDataRows.Count > 0)
               {
                  formPresenter.UnLink(unbindableDataRows);
               }
            }
            finally
            {
               referencedBindingSource.RaiseListChangedEvents = true;
               referencedBindingSource.ResetBindings(false);
            }
         }
         catch (Exception ex)
         {
            logger.Error(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_UnableToRemoveLinks, ex);
            MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_UnableToRemoveLinks, ex),
                            AssetManagement_UI_Tags.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
         }
         finally
         {
            referencedDataGridView.Refresh();
            Cursor = mouseCursor;
         }
      }

      /// <summary>
      /// Fills a referenced row through the presenter the first time the grid needs it; later calls
      /// for the same row do nothing.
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
               // Marking the row in finally means a row whose population throws is not retried on
               // every repaint; it stays as it is.
               formPresenter.ReferencedDocumentSetPresenter.PopulateRow(dataRow);
            }
            finally { dataRow[referencedFormPopulatedDataColumn] = true; }
         }
      }

      /// <summary>
      /// Search-result counterpart of PopulateReferencedRow, using the search presenter and its own
      /// tracking column.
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
            finally { dataRow[foundFormPopulatedDataColumn] = true; }
         }
      }

      #endregion

      #region Virtual mode stuff for referencedDataGridView

      /// <summary>
      /// Gives generated columns their DataTable caption and hides columns flagged Hidden, such as
      /// FormPopulated; every column, including the unbound status column, gets an auto-filter
      /// header cell.
      /// </summary>
      private void referencedDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
      {
         if (e.Column.IsDataBound)
         {
            var column = formPresenter.ReferencedDocumentSetPresenter.Data.Columns[e.Column.DataPropertyName];
            e.Column.HeaderText = column.Caption;
            // A column is hidden only when the Hidden property exists and is true.
            e.Column.Visible = !column.ExtendedProperties.Contains("Hidden") || !(bool)column.ExtendedProperties["Hidden"];
         }

         e.Column.HeaderCell = new DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
      }

      private void referencedDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
      {
         SyncGridColumnsWidth(e.Column);
      }

      /// <summary>
      /// Virtual-mode callback for unbound cells; it first makes sure the underlying row is
      /// populated, then chooses the status icon.
      /// </summary>
      private void referencedDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
      {
         var rowIndex = e.RowIndex;
         var columnIndex = e.ColumnIndex;

         // Indexes outside the binding source, such as those raised during rebinding, are ignored.
         if ((rowIndex < 0) || (rowIndex >= referencedBindingSource.Count)) { return; }

         var dataRow = ((DataRowView)referencedBindingSource[rowIndex]).Row;

         PopulateReferencedRow(dataRow);

         // Just-linked wins over unlinkable. If neither applies, the value stays null and
         // CellFormatting supplies the column's default image.
         if (columnIndex == referencedStatusImageColumn.Index)
         {
            if (Convert.ToBoolean(dataRow[formPresenter.ReferencedJustNowLinkedColumn]))
            {
                e.Value = AssetManagement_UI_Common.Tag_Added_ico.ToBitmap();
            }
            else if (!string.IsNullOrEmpty(dataRow.GetColumnError(formPresenter.ReferencedUnlinkableColumn)))
            {
                e.Value = AssetManagement_UI_Common.Tag_Grayed_ico.ToBitmap();
            }
         }
      }

      /// <summary>
      /// Supplies the status cell's error text from the row's column error on the presenter's
      /// unlinkable column; a row without such an error gets no error text.
      /// </summary>
      private void referencedDataGridView_CellErrorTextNeeded(object sender, DataGridViewCellErrorTextNeededEventArgs e)
      {
         var rowIndex = e.RowIndex;
         var columnIndex = e.ColumnIndex;

         if ((rowIndex < 0) || (rowIndex >= referencedBindingSource.Count)) { return; }

         if (columnIndex == referencedStatusImageColumn.Index)
         {
            var errorText = ((DataRowView)referencedBindingSource[rowIndex]).Row.GetColumnError(formPresenter.ReferencedUnlinkableColumn);
            if (!string.IsNullOrEmpty(errorText))
            {
               e.ErrorText = errorText;
            }
         }
      }

      /// <summary>
      /// Colours the whole referenced row: blue when just linked, grey when the row carries an
      /// unlinkable error, otherwise the default style.
      /// </summary>
      private void referencedDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
      {
         // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
         if (e.ColumnIndex == referencedStatusImageColumn.Index && e.Value == null) e.Value = referencedStatusImageColumn.Image;
         var rowIndex = e.RowIndex;

         if ((rowIndex < 0) || (rowIndex >= referencedBindingSource.Count)) { return; }

         var dataRow = ((DataRowView)referencedBindingSource[rowIndex]).Row;

         if (Convert.ToBoolean(dataRow[formPresenter.ReferencedJustNowLinkedColumn]))
         {
            e.CellStyle.ForeColor = newlyLinkedRowForeColor;
         }
         else if (!string.IsNullOrEmpty(dataRow.GetColumnError(formPresenter.ReferencedUnlinkableColumn)))
         {
            e.CellStyle.ForeColor = dimmedRowForeColor;
         }
      }

      /// <summary>
      /// Keeps the counter and button states in step with the selection.
      /// </summary>
      private void referencedDataGridView_SelectionChanged(object sender, EventArgs e)
      {
         RefreshReferencedItemCounterLabel();
         TuneButtons();
      }

      /// <summary>
      /// Rebinding (after a search, link or filter change) can alter both the row count and the
      /// selection, so the counter and buttons are recomputed.
      /// </summary>
      private void referencedDataGridView_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
      {
         RefreshReferencedItemCounterLabel();
         TuneButtons();
      }

      /// <summary>
      /// Clears every auto-filter on the referenced grid.
      /// </summary>
      private void labShowAllCurrent_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
      {
         DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(referencedDataGridView);
      }

      #endregion

      #region DGV logic and content generator for foundDataGridView

      /// <summary>
      /// Same column setup as the referenced grid, using the search-result table for captions and
      /// the Hidden flag.
      /// </summary>
      private void foundDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
      {
         if (e.Column.IsDataBound)
         {
            var column = formPresenter.SearchResultPresenter.Data.Columns[e.Column.DataPropertyName];
            e.Column.HeaderText = column.Caption;
            e.Column.Visible = !column.ExtendedProperties.Contains("Hidden") || !(bool)column.ExtendedProperties["Hidden"];
         }

         e.Column.HeaderCell = new DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
      }

      private void foundDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
      {
         SyncGridColumnsWidth(e.Column);
      }

      /// <summary>
      /// Populates the row, then shows the grey icon when the row carries a column error on the
      /// presenter's linkable column; other rows fall back to the default image.
      /// </summary>
      private void foundDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
      {
         var rowIndex = e.RowIndex;
         var columnIndex = e.ColumnIndex;

         if ((rowIndex < 0) || (rowIndex >= foundBindingSource.Count)) { return; }

         var dataRow = ((DataRowView)foundBindingSource[rowIndex]).Row;

         PopulateFoundRow(dataRow);

         if ((columnIndex == foundStatusImageColumn.Index) && !string.IsNullOrEmpty(dataRow.GetColumnError(formPresenter.SearchResultLinkableColumn)))
         {
             e.Value = AssetManagement_UI_Common.Tag_Grayed_ico.ToBitmap();
         }
      }

      /// <summary>
      /// Error text for the found grid's status cell comes from the linkable column's error.
      /// </summary>
      private void foundDataGridView_CellErrorTextNeeded(object sender, DataGridViewCellErrorTextNeededEventArgs e)
      {
         var rowIndex = e.RowIndex;
         var columnIndex = e.ColumnIndex;

         if ((rowIndex < 0) || (rowIndex >= foundBindingSource.Count)) { return; }

         if (columnIndex == foundStatusImageColumn.Index)
         {
            var errorText = ((DataRowView)foundBindingSource[rowIndex]).Row.GetColumnError(formPresenter.SearchResultLinkableColumn);
            if (!string.IsNullOrEmpty(errorText))
            {
               e.ErrorText = errorText;
            }
         }
      }

      /// <summary>
      /// Search results have no just-linked state, so only the dimmed colour applies here.
      /// </summary>
      private void foundDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
      {
         // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
         if (e.ColumnIndex == foundStatusImageColumn.Index && e.Value == null) e.Value = foundStatusImageColumn.Image;
         var rowIndex = e.RowIndex;

         if ((rowIndex < 0) || (rowIndex >= foundBindingSource.Count)) { return; }

         if (!string.IsNullOrEmpty(((DataRowView)foundBindingSource[rowIndex]).Row.GetColumnError(formPresenter.SearchResultLinkableColumn)))
         {
            e.CellStyle.ForeColor = dimmedRowForeColor;
         }
      }

      private void foundDataGridView_SelectionChanged(object sender, EventArgs e)
      {
         RefreshFoundItemCounterLabel();
         TuneButtons();
      }

      private void foundDataGridView_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
      {
         RefreshFoundItemCounterLabel();
         TuneButtons();
      }

      /// <summary>
      /// Double-clicking a data row, but not the header, whose index is -1, links the selection
      /// only when the create button is enabled, so privilege and presenter checks from TuneButtons
      /// apply here too.
      /// </summary>
      private void foundDataGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
      {
         if ((e.RowIndex >= 0) && createLinkButton.Enabled)
         {
            LinkSelectedObjects();
         }
      }

      private void labShowAllFound_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
      {
         DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(foundDataGridView);
      }

      #endregion

      /// <summary>
      /// Copies the search fields into the presenter, resets the result set and loads the first
      /// batch, then rebinds the grid once.
      /// </summary>
      private void findButton_Click(object sender, EventArgs e)
      {
         var mouseCursor = Cursor;
         Cursor = Cursors.WaitCursor;

         try
         {
            foundBindingSource.RaiseListChangedEvents = false;
            try
            {
               formPresenter.TagId4Search = objectNumberTextBox.Text;
               formPresenter.Description4Search = descriptionTextBox.Text;
               // The combo box's display text is passed, not its selected object.
               formPresenter.TagType4Search = objectTypeComboBox.Text;

               // The additional filter applies only when IsWelvarelApwf returns true; otherwise it
               // is off whatever the check box shows.
               var enableFiltering = IniSettingsHelper.IsWelvarelApwf(null) ? chkEnableFiltering.Checked : false;
               formPresenter.SearchResultPresenter.SetAdditionalFiltering(enableFiltering);

               formPresenter.SearchResultPresenter.RefreshData();
               // FetchNext runs only while more results remain, and AllFetched also decides
               // whether the Next button stays enabled.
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
         catch (Exception ex)
         {
            logger.Error(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_TagsSearchFailed, ex);
            MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_TagsSearchFailed, ex),
                            AssetManagement_UI_Tags.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
         }
         finally
         {
            Cursor = mouseCursor;
         }
      }

      /// <summary>
      /// Asks the presenter for the next batch of search results under the same
      /// suppressed-notification pattern; errors are reported with the search-failure message.
      /// </summary>
      private void nextButton_Click(object sender, EventArgs e)
      {
         var mouseCursor = Cursor;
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
         catch (Exception ex)
         {
            logger.Error(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_TagsSearchFailed, ex);
            MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_TagsSearchFailed, ex),
                            AssetManagement_UI_Tags.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
         }
         finally
         {
            Cursor = mouseCursor;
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
      /// Passes the form to the presenter as owner for whatever UI object creation needs; the
      /// referenced list is rebound afterwards whether or not creation succeeds.
      /// </summary>
      private void newObjectButton_Click(object sender, EventArgs e)
      {
         var mouseCursor = Cursor;
         Cursor = Cursors.WaitCursor;
         try
         {
            referencedBindingSource.RaiseListChangedEvents = false;
            try
            {
               formPresenter.CreateNewObject(this);
            }
            finally
            {
               referencedBindingSource.RaiseListChangedEvents = true;
               referencedBindingSource.ResetBindings(false);
            }
         }
         catch (Exception ex)
         {
            logger.Error(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_UnableToAddNew, ex);
            MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.ManageTagsForm_ErrorMessage_UnableToAddNew, ex),
                            AssetManagement_UI_Tags.NewObjectCreationFailureMessage, MessageBoxButtons.OK, MessageBoxIcon.Error);
         }
         finally
         {
            Cursor = mouseCursor;
         }
      }

      /// <summary>
      /// Persists every change, including ones made from code in TuneButtons.
      /// </summary>
      private void chkEnableFiltering_CheckedChanged(object sender, EventArgs e)
      {
         RegistryHelper.SetUseAdditionalFilteringValue(chkEnableFiltering.Checked);
      }

      #region Windows Form Designer generated code

      private IContainer components;
      private GroupBox groupBox1;
      private Label lbIndication;
      private Label descriptionSearchScopeLabel;
      private Label lbName;
      private ComboBox objectTypeComboBox;
      private TextBox descriptionTextBox;
      private TextBox objectNumberTextBox;
      private Button closeButton;
      private Button findButton;
      private SplitContainer splitContainer1;
      /// <summary>
      /// Upper grid, bound to the search results.
      /// </summary>
      private DataGridView foundDataGridView;
      private Button createLinkButton;
      /// <summary>
      /// Lower grid, bound to the currently referenced items.
      /// </summary>
      private DataGridView referencedDataGridView;
      private BindingSource referencedBindingSource;
      private BindingSource foundBindingSource;
      private Button removeLinkButton;
      private Button newObjectButton;
      private LinkLabel showAllFoundLabel;
      private LinkLabel showAllReferencedLabel;
      private SplitContainer splitContainer3;
      private SplitContainer splitContainer2;
      private Label globalSearchScopeLabel;
      private Panel panel1;
      private DataGridViewImageColumn dataGridViewImageColumn1;
      private Button nextButton;
      private DataGridViewImageColumn foundStatusImageColumn;
      private DataGridViewImageColumn referencedStatusImageColumn;
      private Label foundItemCounterLabel;
      private Label referencedItemCounterLabel;
      private DataGridViewImageColumn dataGridViewImageColumn2;
      private CheckBox chkEnableFiltering;

      /// <summary>
      /// Both binding sources are created with the components container, so disposing it releases
      /// them along with the form.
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
      /// Builds the control tree. Both grids are set to virtual mode, read-only, full-row select,
      /// and start with AutoGenerateColumns off, so only the status image column exists until the
      /// constructor turns generation on. The two search text boxes are bound to user settings with
      /// OnPropertyChanged updates, Enter triggers Find, and Escape closes through the Cancel
      /// button.
      /// </summary>
      private void InitializeComponent()
      {
         this.components = new Container();
         ComponentResourceManager resources = new ComponentResourceManager(typeof(ManageTagsForm));
         DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle6 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle7 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle8 = new DataGridViewCellStyle();
         DataGridViewCellStyle dataGridViewCellStyle9 = new DataGridViewCellStyle();
         this.splitContainer3 = new SplitContainer();
         this.splitContainer2 = new SplitContainer();
         this.objectNumberTextBox = new TextBox();
         this.lbName = new Label();
         this.descriptionTextBox = new TextBox();
         this.descriptionSearchScopeLabel = new Label();
         this.globalSearchScopeLabel = new Label();
         this.chkEnableFiltering = new CheckBox();
         this.nextButton = new Button();
         this.findButton = new Button();
         this.objectTypeComboBox = new ComboBox();
         this.lbIndication = new Label();
         this.splitContainer1 = new SplitContainer();
         this.showAllFoundLabel = new LinkLabel();
         this.foundDataGridView = new DataGridView();
         this.foundStatusImageColumn = new DataGridViewImageColumn();
         this.foundBindingSource = new BindingSource(this.components);
         this.createLinkButton = new Button();
         this.foundItemCounterLabel = new Label();
         this.showAllReferencedLabel = new LinkLabel();
         this.referencedDataGridView = new DataGridView();
         this.referencedStatusImageColumn = new DataGridViewImageColumn();
         this.referencedBindingSource = new BindingSource(this.components);
         this.panel1 = new Panel();
         this.closeButton = new Button();
         this.newObjectButton = new Button();
         this.removeLinkButton = new Button();
         this.referencedItemCounterLabel = new Label();
         this.groupBox1 = new GroupBox();
         this.dataGridViewImageColumn1 = new DataGridViewImageColumn();
         this.dataGridViewImageColumn2 = new DataGridViewImageColumn();
         ((ISupportInitialize)(this.splitContainer3)).BeginInit();
         this.splitContainer3.Panel1.SuspendLayout();
         this.splitContainer3.Panel2.SuspendLayout();
         this.splitContainer3.SuspendLayout();
         ((ISupportInitialize)(this.splitContainer2)).BeginInit();
         this.splitContainer2.Panel1.SuspendLayout();
         this.splitContainer2.Panel2.SuspendLayout();
         this.splitContainer2.SuspendLayout();
         ((ISupportInitialize)(this.splitContainer1)).BeginInit();
         this.splitContainer1.Panel1.SuspendLayout();
         this.splitContainer1.Panel2.SuspendLayout();
         this.splitContainer1.SuspendLayout();
         ((ISupportInitialize)(this.foundDataGridView)).BeginInit();
         ((ISupportInitialize)(this.foundBindingSource)).BeginInit();
         ((ISupportInitialize)(this.referencedDataGridView)).BeginInit();
         ((ISupportInitialize)(this.referencedBindingSource)).BeginInit();
         this.panel1.SuspendLayout();
         this.groupBox1.SuspendLayout();
         this.SuspendLayout();
         //
         // splitContainer3
         //
         resources.ApplyResources(this.splitContainer3, "splitContainer3");
         this.splitContainer3.FixedPanel = FixedPanel.Panel2;
         this.splitContainer3.Name = "splitContainer3";
         this.splitContainer3.Panel1.Controls.Add(this.splitContainer2);
         this.splitContainer3.Panel2.Controls.Add(this.chkEnableFiltering);
         this.splitContainer3.Panel2.Controls.Add(this.nextButton);
         this.splitContainer3.Panel2.Controls.Add(this.findButton);
         this.splitContainer3.Panel2.Controls.Add(this.objectTypeComboBox);
         this.splitContainer3.Panel2.Controls.Add(this.lbIndication);
         //
         // splitContainer2
         //
         resources.ApplyResources(this.splitContainer2, "splitContainer2");
         this.splitContainer2.Name = "splitContainer2";
         this.splitContainer2.Panel1.Controls.Add(this.objectNumberTextBox);
         this.splitContainer2.Panel1.Controls.Add(this.lbName);
         this.splitContainer2.Panel2.Controls.Add(this.descriptionTextBox);
         this.splitContainer2.Panel2.Controls.Add(this.descriptionSearchScopeLabel);
         this.splitContainer2.Panel2.Controls.Add(this.globalSearchScopeLabel);
         //
         // objectNumberTextBox
         //
         resources.ApplyResources(this.objectNumberTextBox, "objectNumberTextBox");
         this.objectNumberTextBox.DataBindings.Add(new Binding("Text", Settings.Default, "SearchParameter_ObjectNumber", true, DataSourceUpdateMode.OnPropertyChanged));
         this.objectNumberTextBox.Name = "objectNumberTextBox";
         this.objectNumberTextBox.Text = Settings.Default.SearchParameter_ObjectNumber;
         //
         // lbName
         //
         resources.ApplyResources(this.lbName, "lbName");
         this.lbName.FlatStyle = FlatStyle.System;
         this.lbName.Name = "lbName";
         //
         // descriptionTextBox
         //
         resources.ApplyResources(this.descriptionTextBox, "descriptionTextBox");
         this.descriptionTextBox.DataBindings.Add(new Binding("Text", Settings.Default, "SearchParameter_Description", true, DataSourceUpdateMode.OnPropertyChanged));
         this.descriptionTextBox.Name = "descriptionTextBox";
         this.descriptionTextBox.Text = Settings.Default.SearchParameter_Description;
         //
         // descriptionSearchScopeLabel
         //
         resources.ApplyResources(this.descriptionSearchScopeLabel, "descriptionSearchScopeLabel");
         this.descriptionSearchScopeLabel.FlatStyle = FlatStyle.System;
         this.descriptionSearchScopeLabel.Name = "descriptionSearchScopeLabel";
         //
         // globalSearchScopeLabel
         //
         resources.ApplyResources(this.globalSearchScopeLabel, "globalSearchScopeLabel");
         this.globalSearchScopeLabel.FlatStyle = FlatStyle.System;
         this.globalSearchScopeLabel.Name = "globalSearchScopeLabel";
         //
         // chkEnableFiltering
         //
         resources.ApplyResources(this.chkEnableFiltering, "chkEnableFiltering");
         this.chkEnableFiltering.Name = "chkEnableFiltering";
         this.chkEnableFiltering.UseVisualStyleBackColor = true;
         this.chkEnableFiltering.CheckedChanged += new EventHandler(this.chkEnableFiltering_CheckedChanged);
         //
         // nextButton
         //
         resources.ApplyResources(this.nextButton, "nextButton");
         this.nextButton.Name = "nextButton";
         this.nextButton.UseVisualStyleBackColor = true;
         this.nextButton.Click += new EventHandler(this.nextButton_Click);
         //
         // findButton
         //
         resources.ApplyResources(this.findButton, "findButton");
         this.findButton.Name = "findButton";
         this.findButton.UseVisualStyleBackColor = true;
         this.findButton.Click += new EventHandler(this.findButton_Click);
         //
         // objectTypeComboBox
         //
         this.objectTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
         resources.ApplyResources(this.objectTypeComboBox, "objectTypeComboBox");
         this.objectTypeComboBox.FormattingEnabled = true;
         this.objectTypeComboBox.Name = "objectTypeComboBox";
         //
         // lbIndication
         //
         resources.ApplyResources(this.lbIndication, "lbIndication");
         this.lbIndication.FlatStyle = FlatStyle.System;
         this.lbIndication.Name = "lbIndication";
         //
         // splitContainer1
         //
         resources.ApplyResources(this.splitContainer1, "splitContainer1");
         this.splitContainer1.BorderStyle = BorderStyle.Fixed3D;
         this.splitContainer1.Name = "splitContainer1";
         this.splitContainer1.Panel1.Controls.Add(this.showAllFoundLabel);
         this.splitContainer1.Panel1.Controls.Add(this.foundDataGridView);
         this.splitContainer1.Panel1.Controls.Add(this.createLinkButton);
         this.splitContainer1.Panel1.Controls.Add(this.foundItemCounterLabel);
         this.splitContainer1.Panel2.Controls.Add(this.showAllReferencedLabel);
         this.splitContainer1.Panel2.Controls.Add(this.referencedDataGridView);
         this.splitContainer1.Panel2.Controls.Add(this.panel1);
         this.splitContainer1.Panel2.Controls.Add(this.referencedItemCounterLabel);
         //
         // showAllFoundLabel
         //
         resources.ApplyResources(this.showAllFoundLabel, "showAllFoundLabel");
         this.showAllFoundLabel.Name = "showAllFoundLabel";
         this.showAllFoundLabel.TabStop = true;
         this.showAllFoundLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(this.labShowAllFound_LinkClicked);
         //
         // foundDataGridView
         //
         this.foundDataGridView.AllowUserToAddRows = false;
         this.foundDataGridView.AllowUserToDeleteRows = false;
         this.foundDataGridView.AllowUserToResizeRows = false;
         dataGridViewCellStyle1.BackColor = Color.Lavender;
         this.foundDataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
         resources.ApplyResources(this.foundDataGridView, "foundDataGridView");
         this.foundDataGridView.AutoGenerateColumns = false;
         this.foundDataGridView.BackgroundColor = SystemColors.Window;
         dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
         dataGridViewCellStyle2.BackColor = SystemColors.Control;
         dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 204);
         dataGridViewCellStyle2.ForeColor = SystemColors.WindowText;
         dataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight;
         dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
         dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
         this.foundDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
         this.foundDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
         this.foundDataGridView.Columns.AddRange(new DataGridViewColumn[] {
            this.foundStatusImageColumn});
         this.foundDataGridView.DataSource = this.foundBindingSource;
         dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft;
         dataGridViewCellStyle4.BackColor = SystemColors.Window;
         dataGridViewCellStyle4.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 204);
         dataGridViewCellStyle4.ForeColor = SystemColors.ControlText;
         dataGridViewCellStyle4.SelectionBackColor = SystemColors.Highlight;
         dataGridViewCellStyle4.SelectionForeColor = SystemColors.HighlightText;
         dataGridViewCellStyle4.WrapMode = DataGridViewTriState.False;
         this.foundDataGridView.DefaultCellStyle = dataGridViewCellStyle4;
         this.foundDataGridView.GridColor = SystemColors.ControlLight;
         this.foundDataGridView.Name = "foundDataGridView";
         this.foundDataGridView.ReadOnly = true;
         this.foundDataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
         this.foundDataGridView.RowTemplate.Height = 24;
         this.foundDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
         this.foundDataGridView.VirtualMode = true;
         this.foundDataGridView.CellErrorTextNeeded += new DataGridViewCellErrorTextNeededEventHandler(this.foundDataGridView_CellErrorTextNeeded);
         this.foundDataGridView.CellFormatting += new DataGridViewCellFormattingEventHandler(this.foundDataGridView_CellFormatting);
         this.foundDataGridView.CellMouseDoubleClick += new DataGridViewCellMouseEventHandler(this.foundDataGridView_CellMouseDoubleClick);
         this.foundDataGridView.CellValueNeeded += new DataGridViewCellValueEventHandler(this.foundDataGridView_CellValueNeeded);
         this.foundDataGridView.ColumnAdded += new DataGridViewColumnEventHandler(this.foundDataGridView_ColumnAdded);
         this.foundDataGridView.ColumnWidthChanged += new DataGridViewColumnEventHandler(this.foundDataGridView_ColumnWidthChanged);
         this.foundDataGridView.DataBindingComplete += new DataGridViewBindingCompleteEventHandler(this.foundDataGridView_DataBindingComplete);
         this.foundDataGridView.SelectionChanged += new EventHandler(this.foundDataGridView_SelectionChanged);
         //
         // foundStatusImageColumn
         //
         dataGridViewCellStyle3.NullValue = resources.GetObject("dataGridViewCellStyle3.NullValue");
         this.foundStatusImageColumn.DefaultCellStyle = dataGridViewCellStyle3;
         this.foundStatusImageColumn.Frozen = true;
         resources.ApplyResources(this.foundStatusImageColumn, "foundStatusImageColumn");
         this.foundStatusImageColumn.Name = "foundStatusImageColumn";
         this.foundStatusImageColumn.ReadOnly = true;
         //
         // createLinkButton
         //
         resources.ApplyResources(this.createLinkButton, "createLinkButton");
         this.createLinkButton.Name = "createLinkButton";
         this.createLinkButton.UseVisualStyleBackColor = true;
         this.createLinkButton.Click += new EventHandler(this.createLinkButton_Click);
         //
         // foundItemCounterLabel
         //
         resources.ApplyResources(this.foundItemCounterLabel, "foundItemCounterLabel");
         this.foundItemCounterLabel.Name = "foundItemCounterLabel";
         //
         // showAllReferencedLabel
         //
         resources.ApplyResources(this.showAllReferencedLabel, "showAllReferencedLabel");
         this.showAllReferencedLabel.Name = "showAllReferencedLabel";
         this.showAllReferencedLabel.TabStop = true;
         this.showAllReferencedLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(this.labShowAllCurrent_LinkClicked);
         //
         // referencedDataGridView
         //
         this.referencedDataGridView.AllowUserToAddRows = false;
         this.referencedDataGridView.AllowUserToDeleteRows = false;
         this.referencedDataGridView.AllowUserToResizeRows = false;
         dataGridViewCellStyle5.BackColor = Color.FromArgb(224, 224, 224);
         this.referencedDataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle5;
         resources.ApplyResources(this.referencedDataGridView, "referencedDataGridView");
         this.referencedDataGridView.AutoGenerateColumns = false;
         this.referencedDataGridView.BackgroundColor = SystemColors.Window;
         dataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleLeft;
         dataGridViewCellStyle6.BackColor = SystemColors.Control;
         dataGridViewCellStyle6.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 204);
         dataGridViewCellStyle6.ForeColor = SystemColors.WindowText;
         dataGridViewCellStyle6.SelectionBackColor = SystemColors.Highlight;
         dataGridViewCellStyle6.SelectionForeColor = SystemColors.HighlightText;
         dataGridViewCellStyle6.WrapMode = DataGridViewTriState.False;
         this.referencedDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle6;
         this.referencedDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
         this.referencedDataGridView.Columns.AddRange(new DataGridViewColumn[] {
            this.referencedStatusImageColumn});
         this.referencedDataGridView.DataSource = this.referencedBindingSource;
         this.referencedDataGridView.GridColor = SystemColors.ControlLight;
         this.referencedDataGridView.Name = "referencedDataGridView";
         this.referencedDataGridView.ReadOnly = true;
         this.referencedDataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
         this.referencedDataGridView.RowTemplate.Height = 24;
         this.referencedDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
         this.referencedDataGridView.VirtualMode = true;
         this.referencedDataGridView.CellErrorTextNeeded += new DataGridViewCellErrorTextNeededEventHandler(this.referencedDataGridView_CellErrorTextNeeded);
         this.referencedDataGridView.CellFormatting += new DataGridViewCellFormattingEventHandler(this.referencedDataGridView_CellFormatting);
         this.referencedDataGridView.CellValueNeeded += new DataGridViewCellValueEventHandler(this.referencedDataGridView_CellValueNeeded);
         this.referencedDataGridView.ColumnAdded += new DataGridViewColumnEventHandler(this.referencedDataGridView_ColumnAdded);
         this.referencedDataGridView.ColumnWidthChanged += new DataGridViewColumnEventHandler(this.referencedDataGridView_ColumnWidthChanged);
         this.referencedDataGridView.DataBindingComplete += new DataGridViewBindingCompleteEventHandler(this.referencedDataGridView_DataBindingComplete);
         this.referencedDataGridView.SelectionChanged += new EventHandler(this.referencedDataGridView_SelectionChanged);
         //
         // referencedStatusImageColumn
         //
         dataGridViewCellStyle7.NullValue = resources.GetObject("dataGridViewCellStyle7.NullValue");
         this.referencedStatusImageColumn.DefaultCellStyle = dataGridViewCellStyle7;
         resources.ApplyResources(this.referencedStatusImageColumn, "referencedStatusImageColumn");
         this.referencedStatusImageColumn.Name = "referencedStatusImageColumn";
         this.referencedStatusImageColumn.ReadOnly = true;
         //
         // panel1
         //
         resources.ApplyResources(this.panel1, "panel1");
         this.panel1.Controls.Add(this.closeButton);
         this.panel1.Controls.Add(this.newObjectButton);
         this.panel1.Controls.Add(this.removeLinkButton);
         this.panel1.Name = "panel1";
         //
         // closeButton
         //
         this.closeButton.DialogResult = DialogResult.Cancel;
         resources.ApplyResources(this.closeButton, "closeButton");
         this.closeButton.Name = "closeButton";
         this.closeButton.UseVisualStyleBackColor = true;
         //
         // newObjectButton
         //
         resources.ApplyResources(this.newObjectButton, "newObjectButton");
         this.newObjectButton.Name = "newObjectButton";
         this.newObjectButton.UseVisualStyleBackColor = true;
         this.newObjectButton.Click += new EventHandler(this.newObjectButton_Click);
         //
         // removeLinkButton
         //
         resources.ApplyResources(this.removeLinkButton, "removeLinkButton");
         this.removeLinkButton.Name = "removeLinkButton";
         this.removeLinkButton.UseVisualStyleBackColor = true;
         this.removeLinkButton.Click += new EventHandler(this.removeLinkButton_Click);
         //
         // referencedItemCounterLabel
         //
         resources.ApplyResources(this.referencedItemCounterLabel, "referencedItemCounterLabel");
         this.referencedItemCounterLabel.Name = "referencedItemCounterLabel";
         //
         // groupBox1
         //
         resources.ApplyResources(this.groupBox1, "groupBox1");
         this.groupBox1.Controls.Add(this.splitContainer3);
         this.groupBox1.FlatStyle = FlatStyle.System;
         this.groupBox1.Name = "groupBox1";
         this.groupBox1.TabStop = false;
         //
         // dataGridViewImageColumn1
         //
         dataGridViewCellStyle8.NullValue = resources.GetObject("dataGridViewCellStyle8.NullValue");
         this.dataGridViewImageColumn1.DefaultCellStyle = dataGridViewCellStyle8;
         this.dataGridViewImageColumn1.Frozen = true;
         resources.ApplyResources(this.dataGridViewImageColumn1, "dataGridViewImageColumn1");
         this.dataGridViewImageColumn1.Image = ((Image)(resources.GetObject("dataGridViewImageColumn1.Image")));
         this.dataGridViewImageColumn1.Name = "dataGridViewImageColumn1";
         //
         // dataGridViewImageColumn2
         //
         dataGridViewCellStyle9.NullValue = resources.GetObject("dataGridViewCellStyle9.NullValue");
         this.dataGridViewImageColumn2.DefaultCellStyle = dataGridViewCellStyle9;
         resources.ApplyResources(this.dataGridViewImageColumn2, "dataGridViewImageColumn2");
         this.dataGridViewImageColumn2.Name = "dataGridViewImageColumn2";
         //
         // ManageTagsForm
         //
         this.AcceptButton = this.findButton;
         this.AutoScaleMode = AutoScaleMode.None;
         this.CancelButton = this.closeButton;
         resources.ApplyResources(this, "$this");
         this.Controls.Add(this.splitContainer1);
         this.Controls.Add(this.groupBox1);
         this.Name = "ManageTagsForm";
         this.FormClosing += new FormClosingEventHandler(this.ManageTagsForm_FormClosing);
         this.splitContainer3.Panel1.ResumeLayout(false);
         this.splitContainer3.Panel2.ResumeLayout(false);
         this.splitContainer3.Panel2.PerformLayout();
         ((ISupportInitialize)(this.splitContainer3)).EndInit();
         this.splitContainer3.ResumeLayout(false);
         this.splitContainer2.Panel1.ResumeLayout(false);
         this.splitContainer2.Panel1.PerformLayout();
         this.splitContainer2.Panel2.ResumeLayout(false);
         this.splitContainer2.Panel2.PerformLayout();
         ((ISupportInitialize)(this.splitContainer2)).EndInit();
         this.splitContainer2.ResumeLayout(false);
         this.splitContainer1.Panel1.ResumeLayout(false);
         this.splitContainer1.Panel1.PerformLayout();
         this.splitContainer1.Panel2.ResumeLayout(false);
         this.splitContainer1.Panel2.PerformLayout();
         ((ISupportInitialize)(this.splitContainer1)).EndInit();
         this.splitContainer1.ResumeLayout(false);
         ((ISupportInitialize)(this.foundDataGridView)).EndInit();
         ((ISupportInitialize)(this.foundBindingSource)).EndInit();
         ((ISupportInitialize)(this.referencedDataGridView)).EndInit();
         ((ISupportInitialize)(this.referencedBindingSource)).EndInit();
         this.panel1.ResumeLayout(false);
         this.groupBox1.ResumeLayout(false);
         this.ResumeLayout(false);
      }

      #endregion
   }
}
