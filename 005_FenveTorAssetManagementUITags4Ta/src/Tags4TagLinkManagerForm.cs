/*
 * Runs a dialog in which the user searches for items and links them to, or unlinks them from, the
 * current object through an ILinkManagerPresenter. The upper grid shows the presenter's search
 * results and the lower grid shows the items already linked. Both grids are bound to the
 * presenter's DataTables, and their image columns are filled per cell in virtual mode from each
 * row's link state. Each row is filled in through the presenter the first time the grid asks for
 * one of its cells. Column widths are mirrored between the two grids. On closing, the search
 * inputs, column widths, location and size are saved to application settings, and the constructor
 * restores them. The flag lockColumnWidthSynchronization suppresses width mirroring while the
 * designer or restored settings change widths in bulk.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.Common;

namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    public class Tags4TagLinkManagerForm : Form
    {
        /// <summary>
        /// Text colour for rows that cannot be linked or unlinked: referenced rows whose unlinkable
        /// column carries an error, and found rows with errors on both linkable columns.
        /// </summary>
        static readonly Color dimmedRowForeColor = Color.FromKnownColor(KnownColor.GrayText);
        /// <summary>
        /// Text colour for referenced rows flagged as just linked; it takes priority over the
        /// dimmed colour.
        /// </summary>
        static readonly Color newlyLinkedRowForeColor = Color.FromKnownColor(KnownColor.Blue);
        /// <summary>
        /// Holds the referenced grid's column widths as a serialisable Data string, which is
        /// persisted under its own settings key.
        /// </summary>
        DataGridViewColumnWidthMaintainer referencedColumnWidthMaintainer = new DataGridViewColumnWidthMaintainer();
        DataGridViewColumnWidthMaintainer foundColumnWidthMaintainer = new DataGridViewColumnWidthMaintainer();
        static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(Tags4TagLinkManagerForm));
        private readonly ILinkManagerPresenter formPresenter;
        /// <summary>
        /// While true, SyncGridColumnsWidth does nothing, so width changes made during setup,
        /// restore or mirroring are neither copied to the other grid nor saved again.
        /// </summary>
        private bool lockColumnWidthSynchronization;
        /// <summary>
        /// Presenter column whose text is compared ordinally with "In" to pick the incoming or the
        /// outgoing direction icon.
        /// </summary>
        private readonly DataColumn referencedRefDirectionDataColumn;
        /// <summary>
        /// Form-owned marker column added to the referenced table; DBNull means the row has not
        /// been passed to PopulateRow yet.
        /// </summary>
        private readonly DataColumn referencedFormPopulatedDataColumn;
        /// <summary>
        /// Boolean presenter columns saying whether a found row can be linked as incoming or as
        /// outgoing. Their column errors supply tooltips and the dimmed colour.
        /// </summary>
        private readonly DataColumn foundLinkableInDataColumn;
        private readonly DataColumn foundLinkableOutDataColumn;
        /// <summary>
        /// Form-owned marker column for the search-result table, used in the same way as
        /// referencedFormPopulatedDataColumn.
        /// </summary>
        private readonly DataColumn foundFormPopulatedDataColumn;

        private IContainer components = null;
        private DataGridViewImageColumn dataGridViewImageColumn1;
        private GroupBox groupBox1;
        private SplitContainer splitContainer3;
        private SplitContainer splitContainer2;
        private Label lbName;
        private TextBox objectNumberTextBox;
        private Label descriptionSearchScopeLabel;
        private TextBox descriptionTextBox;
        private Label globalSearchScopeLabel;
        private Button nextButton;
        private Label lbIndication;
        private Button findButton;
        private ComboBox objectTypeComboBox;
        private SplitContainer splitContainer1;
        private LinkLabel showAllFoundLabel;
        private DataGridView foundDataGridView;
        private Button createOutgoingLinksButton;
        private LinkLabel showAllReferencedLabel;
        private DataGridView referencedDataGridView;
        private Panel panel1;
        private Button closeButton;
        private Button newObjectButton;
        private Button removeLinkButton;
        private BindingSource referencedBindingSource;
        private BindingSource foundBindingSource;
        private Button createIncomingLinksButton;
        private Label label1;
        private Label label2;
        private Label label4;
        private Label label3;
        private DataGridViewImageColumn referencedStatusImageColumn;
        private DataGridViewImageColumn referencedDirectionIconColumn;
        private Label foundItemCounterLabel;
        private Label referencedItemCounterLabel;
        private DataGridViewImageColumn foundStatusImageColumn;
        private DataGridViewImageColumn foundIncomingLinkingStateColumn;
        private DataGridViewImageColumn foundOutgoingLinkingStateColumn;
        private DataGridViewImageColumn dataGridViewImageColumn2;
        private DataGridViewImageColumn dataGridViewImageColumn3;
        private DataGridViewImageColumn dataGridViewImageColumn4;
        private DataGridViewImageColumn dataGridViewImageColumn5;

        /// <summary>
        /// Requires a presenter. Binds both grids to its tables, adds the hidden marker columns,
        /// then sets the button states and restores saved settings. ColumnAdded handlers look up
        /// the presenter's tables, so the presenter field must be set before any bound column is
        /// generated.
        /// </summary>
        public Tags4TagLinkManagerForm(ILinkManagerPresenter formPresenter)
        {
            if (formPresenter == null)
                throw new ArgumentNullException("formPresenter");

            // The designer sets column widths and raises ColumnWidthChanged. The lock keeps those
            // events from mirroring or saving widths before the form is ready. The finally block
            // releases the lock even if setup throws.
            lockColumnWidthSynchronization = true;
            try
            {
                InitializeComponent();
            }
            finally
            {
                lockColumnWidthSynchronization = false;
            }

            this.formPresenter = formPresenter;

            if (!formPresenter.UserHasEditPrivilege)
                this.Text += String.Format(" ({0})", AssetManagement_UI_Tags4Tag.LinkManagerForm_TitleMsg_UserHasNotEditPrivilege);

            // The designer turned automatic columns off. Switching it on here lets the grid add
            // one column per DataTable column next to the designer's unbound image columns, and
            // the ColumnAdded handler captions or hides each one.
            referencedDataGridView.AutoGenerateColumns = true;
            referencedBindingSource.DataSource = formPresenter.ReferencedDocumentSetPresenter.Data;
            referencedStatusImageColumn.Image = AssetManagement_UI_Common.Tag_Regular_img;
            referencedDirectionIconColumn.Image = AssetManagement_UI_Common.Incoming_Regular_img;
            referencedRefDirectionDataColumn = formPresenter.ReferencedDocumentSetPresenter.Data.Columns["RefDirection"];
            // The Hidden property is set before the column joins the table, so any grid column
            // generated for it is hidden by the ColumnAdded handler.
            referencedFormPopulatedDataColumn = new DataColumn("FormPopulated", typeof(bool));
            referencedFormPopulatedDataColumn.ExtendedProperties["Hidden"] = true;
            formPresenter.ReferencedDocumentSetPresenter.Data.Columns.Add(referencedFormPopulatedDataColumn);

            foundDataGridView.AutoGenerateColumns = true;
            foundBindingSource.DataSource = formPresenter.SearchResultPresenter.Data;
            foundStatusImageColumn.Image = AssetManagement_UI_Common.Tag_Regular_img;
            foundIncomingLinkingStateColumn.Image = AssetManagement_UI_Common.Incoming_Regular_img;
            foundOutgoingLinkingStateColumn.Image = AssetManagement_UI_Common.Outgoing_Regular_img;
            foundLinkableInDataColumn = formPresenter.SearchResultPresenter.Data.Columns["LinkableAsIncoming"];
            foundLinkableOutDataColumn = formPresenter.SearchResultPresenter.Data.Columns["LinkableAsOutgoing"];
            foundFormPopulatedDataColumn = new DataColumn("FormPopulated", typeof(bool));
            foundFormPopulatedDataColumn.ExtendedProperties["Hidden"] = true;
            formPresenter.SearchResultPresenter.Data.Columns.Add(foundFormPopulatedDataColumn);

            // The inner assignment shows the global-scope label when the search scope is global.
            // The outer one shows the description-scope label otherwise, so exactly one of the two
            // is visible.
            descriptionSearchScopeLabel.Visible = !(globalSearchScopeLabel.Visible = formPresenter.SearchScopeIsGlobal);
            objectTypeComboBox.DataSource = this.formPresenter.GetObjectIndicationPropertyValues();

            referencedItemCounterLabel.Text = string.Empty;
            foundItemCounterLabel.Text = string.Empty;

            // TuneButtons runs before RestoreSettings. The button states do not depend on the
            // restored search text, because a search only runs when Find is clicked.
            TuneButtons();
            RestoreSettings();
        }

        #region Event handlers - Form itself
        private void LinkManagerForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Persists the form state on every close, including a close through closeButton, which
            // is the CancelButton.
            SaveSettings();
        }
        #endregion

        #region Settings
        /// <summary>
        /// Writes the search inputs, both grids' column widths, and the form location and size to
        /// the default settings, then saves them once at the end.
        /// </summary>
        private void SaveSettings()
        {
            Properties.Settings.Default.SearchParameter_ObjectNumber = objectNumberTextBox.Text;
            Properties.Settings.Default.SearchParameter_Description = descriptionTextBox.Text;
            // Convert.ToString turns a null selection into an empty string. That value then
            // matches no item on restore, and the combo box keeps its default selection.
            Properties.Settings.Default.SearchParameter_ObjectType = Convert.ToString(objectTypeComboBox.SelectedItem);

            referencedColumnWidthMaintainer.Save(referencedDataGridView.Columns);
            string referencedColumnsData = referencedColumnWidthMaintainer.Data;
            // An empty width string does not overwrite widths stored in an earlier session.
            if (!String.IsNullOrEmpty(referencedColumnsData))
                Properties.Settings.Default.LinkManagerForm_ReferencedDataGridViews_Columns = referencedColumnsData;

            foundColumnWidthMaintainer.Save(foundDataGridView.Columns);
            string foundColumnsData = foundColumnWidthMaintainer.Data;
            if (!String.IsNullOrEmpty(foundColumnsData))
                Properties.Settings.Default.LinkManagerForm_FoundDataGridViews_Columns = foundColumnsData;

            Properties.Settings.Default.LinkManagerForm_Location = Location;
            Properties.Settings.Default.LinkManagerForm_Size = Size;
            Properties.Settings.Default.Save();
        }

        /// <summary>
        /// Places the form from the saved bounds, refills the search inputs, and applies the saved
        /// column widths to both grids.
        /// </summary>
        private void RestoreSettings()
        {
            // A zero height or width means no bounds were ever saved, so the form keeps its
            // designer position and size.
            if (Properties.Settings.Default.LinkManagerForm_Size.Height != 0 && Properties.Settings.Default.LinkManagerForm_Size.Width != 0)
            {
                Point location = Properties.Settings.Default.LinkManagerForm_Location;
                Size size = Properties.Settings.Default.LinkManagerForm_Size;
                Rectangle workingArea = Screen.GetWorkingArea(this);

                // Keep the form inside the visible working area
                if (location.X < workingArea.Left || location.X + size.Width > workingArea.Right)
                    location = new Point(workingArea.Left, location.Y);
                // Each axis is handled on its own: an out-of-range edge moves the form to the
                // working area's left or top edge. Then any remaining overflow is cut from the
                // size. For example, with a working area from 0 to 1920 wide, X = 1500 and width
                // 600 ends 180 past the right edge, so X becomes 0 and the width stays 600. With X
                // = 0 and width 2500, X stays 0 and the width shrinks to 1920.
                if (location.Y < workingArea.Top || location.Y + size.Height > workingArea.Bottom)
                    location = new Point(location.X, workingArea.Top);
                if (location.X + size.Width > workingArea.Right)
                    size = new Size(workingArea.Right - location.X, size.Height);
                if (location.Y + size.Height > workingArea.Bottom)
                    size = new Size(size.Width, workingArea.Bottom - location.Y);

                Location = location;
                Size = size;
            }

            objectNumberTextBox.Text = Properties.Settings.Default.SearchParameter_ObjectNumber;
            descriptionTextBox.Text = Properties.Settings.Default.SearchParameter_Description;
            // FindStringExact returns -1 when the saved type is no longer offered, and the current
            // selection is then kept.
            int objectTypeIndex = objectTypeComboBox.FindStringExact(Properties.Settings.Default.SearchParameter_ObjectType);
            if (objectTypeIndex >= 0)
                objectTypeComboBox.SelectedIndex = objectTypeIndex;

            // Restoring widths raises ColumnWidthChanged on every column. The lock stops each
            // change from being copied to the other grid and overriding that grid's own saved
            // widths.
            lockColumnWidthSynchronization = true;
            try
            {
                referencedColumnWidthMaintainer.Data = Properties.Settings.Default.LinkManagerForm_ReferencedDataGridViews_Columns;
                referencedColumnWidthMaintainer.Restore(referencedDataGridView.Columns);
                foundColumnWidthMaintainer.Data = Properties.Settings.Default.LinkManagerForm_FoundDataGridViews_Columns;
                foundColumnWidthMaintainer.Restore(foundDataGridView.Columns);
            }
            finally
            {
                lockColumnWidthSynchronization = false;
            }
        }
        #endregion

        #region Event handlers - referenced data grid
        /// <summary>
        /// Takes the header text from the DataColumn's Caption. It hides bound columns whose Hidden
        /// extended property is true; that property is cast to bool, so it must hold a bool. Every
        /// column, the unbound image columns included, gets a header cell that supports
        /// auto-filtering.
        /// </summary>
        private void referencedDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
        {
            if (e.Column.IsDataBound)
            {
                DataColumn correspondingDataColumn = formPresenter.ReferencedDocumentSetPresenter.Data.Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = correspondingDataColumn.Caption;
                e.Column.Visible = !correspondingDataColumn.ExtendedProperties.Contains("Hidden") || !(bool)correspondingDataColumn.ExtendedProperties["Hidden"];
            }
            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
        }

        /// <summary>
        /// Forwards to SyncGridColumnsWidth, which ignores the event while the lock flag is set.
        /// </summary>
        private void referencedDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            SyncGridColumnsWidth(e.Column);
        }

        /// <summary>
        /// Virtual mode asks here for values of the unbound image columns. The row is first filled
        /// through the presenter, once per row. A cell left without a value falls back to the
        /// column image in CellFormatting: the regular tag image, or the regular incoming arrow.
        /// </summary>
        private void referencedDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            int rowIndex = e.RowIndex, columnIndex = e.ColumnIndex;
            // Row indexes outside the binding source, such as header rows or stale indexes after a
            // reset, are ignored.
            if (rowIndex < 0 || rowIndex >= referencedBindingSource.Count)
                return;
            DataRow dataRow = ((DataRowView)referencedBindingSource[rowIndex]).Row;
            PopulateReferencedRow(dataRow);

            if (columnIndex == referencedStatusImageColumn.Index || columnIndex == referencedDirectionIconColumn.Index)
            {
                // A non-empty column error on the presenter's unlinkable column marks the row as
                // unlinkable. The same test drives the tooltip and the row colour.
                bool unlinkable = !String.IsNullOrEmpty(dataRow.GetColumnError(formPresenter.ReferencedUnlinkableColumn));
                bool justNowLinked = (bool)dataRow[formPresenter.ReferencedJustNowLinkedColumn];

                if (columnIndex == referencedStatusImageColumn.Index)
                {
                    // Just-linked wins over unlinkable. A regular row keeps a null value so that
                    // CellFormatting shows the column image.
                    if (justNowLinked)
                        e.Value = AssetManagement_UI_Common.Tag_Added_img;
                    else if (unlinkable)
                        e.Value = AssetManagement_UI_Common.Tag_Grayed_img;
                }
                else if (columnIndex == referencedDirectionIconColumn.Index)
                {
                    // Any direction text other than exactly "In" counts as outgoing. The column's
                    // default image is the incoming arrow, so a regular outgoing row needs the
                    // outgoing image set explicitly.
                    bool incoming = "In".Equals(dataRow[referencedRefDirectionDataColumn].ToString(), StringComparison.Ordinal);
                    if (justNowLinked)
                        e.Value = incoming ? AssetManagement_UI_Common.Incoming_Added_img : AssetManagement_UI_Common.Outgoing_Added_img;
                    else if (unlinkable)
                        e.Value = incoming ? AssetManagement_UI_Common.Incoming_Grayed_img : AssetManagement_UI_Common.Outgoing_Grayed_img;
                    else if (!incoming)
                        e.Value = AssetManagement_UI_Common.Outgoing_Regular_img;
                }
            }
        }

        /// <summary>
        /// Shows the unlinkable column error as a tooltip on the status image cell only. Rows
        /// without an error leave ErrorText untouched.
        /// </summary>
        private void referencedDataGridView_CellErrorTextNeeded(object sender, DataGridViewCellErrorTextNeededEventArgs e)
        {
            int rowIndex = e.RowIndex, columnIndex = e.ColumnIndex;
            if (rowIndex < 0 || rowIndex >= referencedBindingSource.Count)
                return;

            if (columnIndex == referencedStatusImageColumn.Index)
            {
                string error = ((DataRowView)referencedBindingSource[rowIndex]).Row.GetColumnError(formPresenter.ReferencedUnlinkableColumn);
                if (!String.IsNullOrEmpty(error))
                    e.ErrorText = error;
            }
        }

        /// <summary>
        /// Sets the row text colour from the same two conditions CellValueNeeded uses: blue for
        /// just linked, otherwise grey for unlinkable.
        /// </summary>
        private void referencedDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
            if (e.ColumnIndex == referencedStatusImageColumn.Index && e.Value == null) e.Value = referencedStatusImageColumn.Image;
            if (e.ColumnIndex == referencedDirectionIconColumn.Index && e.Value == null) e.Value = referencedDirectionIconColumn.Image;
            // The image substitution above runs before the range check, so out-of-range cells also
            // get the column image.
            int rowIndex = e.RowIndex;
            if (rowIndex < 0 || rowIndex >= referencedBindingSource.Count)
                return;
            DataRow dataRow = ((DataRowView)referencedBindingSource[rowIndex]).Row;

            if ((bool)dataRow[formPresenter.ReferencedJustNowLinkedColumn])
                e.CellStyle.ForeColor = newlyLinkedRowForeColor;
            else if (!String.IsNullOrEmpty(dataRow.GetColumnError(formPresenter.ReferencedUnlinkableColumn)))
                e.CellStyle.ForeColor = dimmedRowForeColor;
        }

        /// <summary>
        /// Both the selection and data-binding events update the counter and re-evaluate which
        /// actions the new rows allow.
        /// </summary>
        private void referencedDataGridView_SelectionChanged(object sender, EventArgs e)
        {
            RefreshReferencedItemCounterLabel();
            TuneButtons();
        }

        private void referencedDataGridView_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            RefreshReferencedItemCounterLabel();
            TuneButtons();
        }

        /// <summary>
        /// Clears every auto-filter on the referenced grid; TuneButtons hides this link whenever no
        /// filter is active.
        /// </summary>
        private void showAllReferencedLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(referencedDataGridView);
        }
        #endregion

        #region Event handlers - found data grid
        /// <summary>
        /// Mirrors referencedDataGridView_ColumnAdded, but looks up captions and the Hidden flag in
        /// the search-result table.
        /// </summary>
        private void foundDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e)
        {
            if (e.Column.IsDataBound)
            {
                DataColumn correspondingDataColumn = formPresenter.SearchResultPresenter.Data.Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = correspondingDataColumn.Caption;
                e.Column.Visible = !correspondingDataColumn.ExtendedProperties.Contains("Hidden") || !(bool)correspondingDataColumn.ExtendedProperties["Hidden"];
            }
            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
        }

        private void foundDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            SyncGridColumnsWidth(e.Column);
        }

        /// <summary>
        /// Fills the found grid's three image cells after populating the row once. A row is
        /// unlinkable only when neither direction is possible, and then its status cell turns grey.
        /// A direction that is not possible shows Nothing_img. Cells left null fall back to the
        /// column image in CellFormatting.
        /// </summary>
        private void foundDataGridView_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            int rowIndex = e.RowIndex, columnIndex = e.ColumnIndex;
            if (rowIndex < 0 || rowIndex >= foundBindingSource.Count)
                return;
            DataRow dataRow = ((DataRowView)foundBindingSource[rowIndex]).Row;
            PopulateFoundRow(dataRow);

            if (columnIndex == foundStatusImageColumn.Index || columnIndex == foundIncomingLinkingStateColumn.Index || columnIndex == foundOutgoingLinkingStateColumn.Index)
            {
                // Both linkable columns are read as bool, so every search-result row must hold a
                // boolean value in them.
                bool linkableIn = (bool)dataRow[foundLinkableInDataColumn];
                bool linkableOut = (bool)dataRow[foundLinkableOutDataColumn];
                bool unlinkable = !linkableIn && !linkableOut;

                if (columnIndex == foundStatusImageColumn.Index)
                {
                    if (unlinkable)
                        e.Value = AssetManagement_UI_Common.Tag_Grayed_img;
                }
                else if (columnIndex == foundIncomingLinkingStateColumn.Index)
                {
                    if (!linkableIn)
                        e.Value = AssetManagement_UI_Common.Nothing_img;
                    else if (unlinkable)
                        e.Value = AssetManagement_UI_Common.Incoming_Grayed_img;
                }
                else if (columnIndex == foundOutgoingLinkingStateColumn.Index)
                {
                    if (!linkableOut)
                        e.Value = AssetManagement_UI_Common.Nothing_img;
                    else if (unlinkable)
                        e.Value = AssetManagement_UI_Common.Outgoing_Grayed_img;
                }
            }
        }

        /// <summary>
        /// Picks the linkable column matching the hovered direction cell. The status column and the
        /// data columns get no tooltip.
        /// </summary>
        private void foundDataGridView_CellErrorTextNeeded(object sender, DataGridViewCellErrorTextNeededEventArgs e)
        {
            int rowIndex = e.RowIndex, columnIndex = e.ColumnIndex;
            if (rowIndex < 0 || rowIndex >= foundBindingSource.Count)
                return;

            DataColumn linkableDataColumn =
                columnIndex == foundIncomingLinkingStateColumn.Index ? foundLinkableInDataColumn :
                columnIndex == foundOutgoingLinkingStateColumn.Index ? foundLinkableOutDataColumn :
                null;
            if (linkableDataColumn != null)
            {
                string error = ((DataRowView)foundBindingSource[rowIndex]).Row.GetColumnError(linkableDataColumn);
                if (!String.IsNullOrEmpty(error))
                    e.ErrorText = error;
            }
        }

        /// <summary>
        /// Dims a found row only when both linkable columns carry a column error. This test is
        /// separate from the boolean values CellValueNeeded reads.
        /// </summary>
        private void foundDataGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Mono ignores the column's Image for a cell left without a value, so the cell is handed it here.
            if (e.ColumnIndex == foundStatusImageColumn.Index && e.Value == null) e.Value = foundStatusImageColumn.Image;
            if (e.ColumnIndex == foundIncomingLinkingStateColumn.Index && e.Value == null) e.Value = foundIncomingLinkingStateColumn.Image;
            if (e.ColumnIndex == foundOutgoingLinkingStateColumn.Index && e.Value == null) e.Value = foundOutgoingLinkingStateColumn.Image;
            int rowIndex = e.RowIndex;
            if (rowIndex < 0 || rowIndex >= foundBindingSource.Count)
                return;
            DataRow dataRow = ((DataRowView)foundBindingSource[rowIndex]).Row;
            if (!String.IsNullOrEmpty(dataRow.GetColumnError(foundLinkableInDataColumn)) && !String.IsNullOrEmpty(dataRow.GetColumnError(foundLinkableOutDataColumn)))
                e.CellStyle.ForeColor = dimmedRowForeColor;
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

        private void showAllFoundLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(foundDataGridView);
        }
        #endregion

        #region Event handlers - buttons
        /// <summary>
        /// Copies the three search inputs into the presenter, reloads the results and fetches the
        /// first batch if more remain. List-change events are muted during the reload so the grid
        /// is reset once instead of per row. ResetBindings(false) redraws items without rebuilding
        /// columns.
        /// </summary>
        private void findButton_Click(object sender, EventArgs e)
        {
            Cursor previousCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            try
            {
                foundBindingSource.RaiseListChangedEvents = false;
                try
                {
                    formPresenter.tagId4Search = objectNumberTextBox.Text;
                    formPresenter.description4Search = descriptionTextBox.Text;
                    formPresenter.tagType4Search = objectTypeComboBox.Text;
                    formPresenter.SearchResultPresenter.RefreshData();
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
                RefreshFoundItemCounterLabel();
            }
            finally
            {
                // The saved cursor is restored in the finally block, even when the search throws.
                // The exception itself is not caught here.
                this.Cursor = previousCursor;
            }
        }

        /// <summary>
        /// Appends the next batch of results. TuneButtons then disables Next once the presenter
        /// reports that all results are fetched.
        /// </summary>
        private void nextButton_Click(object sender, EventArgs e)
        {
            Cursor previousCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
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
                RefreshFoundItemCounterLabel();
                TuneButtons();
            }
            finally
            {
                this.Cursor = previousCursor;
            }
        }

        /// <summary>
        /// Links every selected found row as incoming; the true argument separates this from the
        /// outgoing button. Both binding sources are muted and reset in nested finally blocks, so
        /// each is re-enabled and reset even if Link throws.
        /// </summary>
        private void createIncomingLinksButton_Click(object sender, EventArgs e)
        {
            Cursor previousCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            try
            {
                referencedBindingSource.RaiseListChangedEvents = false;
                try
                {
                    foundBindingSource.RaiseListChangedEvents = false;
                    try
                    {
                        // Selected rows without a DataRowView behind them are skipped. With no
                        // rows collected, Link is not called.
                        List<DataRow> docList = new List<DataRow>(foundDataGridView.SelectedRows.Count);
                        foreach (DataGridViewRow selectedRow in foundDataGridView.SelectedRows)
                        {
                            DataRowView rowView = selectedRow.DataBoundItem as DataRowView;
                            if (rowView != null)
                                docList.Add(rowView.Row);
                        }
                        if (docList.Count > 0)
                            formPresenter.Link(docList, true);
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
                // A failed link is logged and shown with its inner exception messages. The dialog
                // stays open.
                logger.Error(AssetManagement_UI_Tags4Tag.LinkManagerForm_UnableToCreateLinks, ex);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.LinkManagerForm_UnableToCreateLinks, ex),
                                AssetManagement_UI_Tags4Tag.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Refresh repaints the virtual image cells and row colours, which depend on the
                // new link state, and the counters are recomputed from the reset grids.
                foundDataGridView.Refresh();
                referencedDataGridView.Refresh();
                RefreshFoundItemCounterLabel();
                RefreshReferencedItemCounterLabel();
                this.Cursor = previousCursor;
            }
        }

        /// <summary>
        /// Same flow as createIncomingLinksButton_Click, with false passed to Link for the outgoing
        /// direction.
        /// </summary>
        private void createOutgoingLinksButton_Click(object sender, EventArgs e)
        {
            Cursor previousCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            try
            {
                referencedBindingSource.RaiseListChangedEvents = false;
                try
                {
                    foundBindingSource.RaiseListChangedEvents = false;
                    try
                    {
                        List<DataRow> docList = new List<DataRow>(foundDataGridView.SelectedRows.Count);
                        foreach (DataGridViewRow selectedRow in foundDataGridView.SelectedRows)
                        {
                            DataRowView rowView = selectedRow.DataBoundItem as DataRowView;
                            if (rowView != null)
                                docList.Add(rowView.Row);
                        }
                        if (docList.Count > 0)
                            formPresenter.Link(docList, false);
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
                logger.Error(AssetManagement_UI_Tags4Tag.LinkManagerForm_UnableToCreateLinks, ex);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.LinkManagerForm_UnableToCreateLinks, ex),
                                AssetManagement_UI_Tags4Tag.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                foundDataGridView.Refresh();
                referencedDataGridView.Refresh();
                RefreshFoundItemCounterLabel();
                RefreshReferencedItemCounterLabel();
                this.Cursor = previousCursor;
            }
        }

        /// <summary>
        /// Unlinks the selected referenced rows. Only the referenced binding source is muted and
        /// reset, and only that grid is repainted afterwards.
        /// </summary>
        private void removeLinkButton_Click(object sender, EventArgs e)
        {
            Cursor previousCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            try
            {
                referencedBindingSource.RaiseListChangedEvents = false;
                try
                {
                    List<DataRow> docList = new List<DataRow>(foundDataGridView.SelectedRows.Count);
                    // The rows are gathered from the referenced grid's selection.
                    foreach (DataGridViewRow selectedRow in referencedDataGridView.SelectedRows)
                    {
                        DataRowView rowView = selectedRow.DataBoundItem as DataRowView;
                        if (rowView != null)
                            docList.Add(rowView.Row);
                    }
                    if (docList.Count > 0)
                        formPresenter.UnLink(docList);
                }
                finally
                {
                    referencedBindingSource.RaiseListChangedEvents = true;
                    referencedBindingSource.ResetBindings(false);
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags4Tag.LinkManagerForm_ErrorMsg_UnableToRemoveLinks, ex);
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.LinkManagerForm_ErrorMsg_UnableToRemoveLinks, ex),
                                AssetManagement_UI_Tags4Tag.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                referencedDataGridView.Refresh();
                RefreshReferencedItemCounterLabel();
                this.Cursor = previousCursor;
            }
        }
        #endregion

        /// <summary>
        /// Fills a row through the presenter the first time it is painted. The marker is set in the
        /// finally block, so a row whose PopulateRow throws is not retried on every repaint.
        /// </summary>
        private void PopulateReferencedRow(DataRow dataRow)
        {
            if (dataRow == null)
                throw new ArgumentNullException("dataRow");

            // The marker column is added without a default, so every existing or new row starts as
            // DBNull until it is populated here.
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
        /// Search-result counterpart of PopulateReferencedRow, with its own marker column.
        /// </summary>
        private void PopulateFoundRow(DataRow dataRow)
        {
            if (dataRow == null)
                throw new ArgumentNullException("dataRow");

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

        /// <summary>
        /// Recomputes the visibility of the filter-reset links and the enabled state of every
        /// action button. It reads privileges and availability from the presenter on each call, so
        /// results change as selection, fetch state or rights change.
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        private void TuneButtons()
        {
            // Show links if filtering is active
            string referencedFilterStatus = DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(referencedDataGridView);
            showAllReferencedLabel.Visible = !String.IsNullOrEmpty(referencedFilterStatus);

            string foundFilterStatus = DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(foundDataGridView);
            showAllFoundLabel.Visible = !String.IsNullOrEmpty(foundFilterStatus);

            // Enable/disable Next button
            nextButton.Enabled = !formPresenter.SearchResultPresenter.AllFetched;

            // Enable/disable button related to editing privilege (recheck) 
            bool userHasEditPrivilege = formPresenter.UserHasEditPrivilege;
            newObjectButton.Enabled = userHasEditPrivilege;

            // Enable/disable button related to current selection of found grid
            if (foundDataGridView.SelectedRows.Count < 1 || !userHasEditPrivilege)
            {
                createIncomingLinksButton.Enabled = false;
                createOutgoingLinksButton.Enabled = false;
            }
            else
            {
                List<DataRow> rows = new List<DataRow>(foundDataGridView.SelectedRows.Count);
                foreach (DataGridViewRow selectedRow in foundDataGridView.SelectedRows)
                {
                    DataRowView rowView = selectedRow.DataBoundItem as DataRowView;
                    if (rowView != null)
                        rows.Add(rowView.Row);
                }
                bool linkingAvailableAsIncoming;
                bool linkingAvailableAsOutgoing;
                formPresenter.LinkingAvailability(rows, out linkingAvailableAsIncoming, out linkingAvailableAsOutgoing);

                createIncomingLinksButton.Enabled = linkingAvailableAsIncoming;
                createOutgoingLinksButton.Enabled = linkingAvailableAsOutgoing;
            }
            // Remove is enabled only when the user can edit and the presenter allows unlinking
            // every selected referenced row as a set.
            if (referencedDataGridView.SelectedRows.Count < 1 || !userHasEditPrivilege)
            {
                removeLinkButton.Enabled = false;
            }
            else
            {
                List<DataRow> rows = new List<DataRow>(referencedDataGridView.SelectedRows.Count);
                foreach (DataGridViewRow selectedRow in referencedDataGridView.SelectedRows)
                {
                    DataRowView rowView = selectedRow.DataBoundItem as DataRowView;
                    if (rowView != null)
                        rows.Add(rowView.Row);
                }
                removeLinkButton.Enabled = formPresenter.UnlinkingAvailable(rows);
            }
        }

        /// <summary>
        /// Shows the selected count and the total row count through a resource format string, and
        /// clears the label when nothing is selected.
        /// </summary>
        private void RefreshReferencedItemCounterLabel()
        {
            referencedItemCounterLabel.Text = referencedDataGridView.SelectedRows.Count > 0 ?
                String.Format(AssetManagement_UI_Tags4Tag.LinkManagerForm_LaberMsg_NItemsSelected, referencedDataGridView.SelectedRows.Count, referencedDataGridView.Rows.Count)
                : string.Empty;
        }

        private void RefreshFoundItemCounterLabel()
        {
            foundItemCounterLabel.Text = foundDataGridView.SelectedRows.Count > 0 ?
                String.Format(AssetManagement_UI_Tags4Tag.LinkManagerForm_LaberMsg_NItemsSelected, foundDataGridView.SelectedRows.Count, foundDataGridView.Rows.Count)
                : string.Empty;
        }

        /// <summary>
        /// Copies a changed column's width to the same-named column of the other grid and records
        /// both widths in their own maintainers. The lock is held while the other column is
        /// resized, so the width event that change raises returns at once instead of bouncing back.
        /// A column with no counterpart of the same name, for example because it is hidden or
        /// absent in the other table, is saved only in its own grid.
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        private void SyncGridColumnsWidth(DataGridViewColumn changedColumn)
        {
            if (!lockColumnWidthSynchronization)
            {
                lockColumnWidthSynchronization = true;
                try
                {
                    // The grid that owns the changed column decides which grid receives the copy
                    // and which maintainer records the change.
                    DataGridView otherDataGridView = changedColumn.DataGridView == referencedDataGridView ? foundDataGridView : referencedDataGridView;

                    DataGridViewColumnWidthMaintainer maintainer = changedColumn.DataGridView == referencedDataGridView ? referencedColumnWidthMaintainer : foundColumnWidthMaintainer;
                    maintainer.Save(changedColumn);

                    DataGridViewColumn otherColumn = otherDataGridView.Columns[changedColumn.Name];
                    if (otherColumn != null)
                    {
                        otherColumn.Width = changedColumn.Width;

                        maintainer = otherColumn.DataGridView == referencedDataGridView ? referencedColumnWidthMaintainer : foundColumnWidthMaintainer;
                        maintainer.Save(otherColumn);
                    }
                }
                finally
                {
                    lockColumnWidthSynchronization = false;
                }
            }
        }

        #region Private support methods
        /// <summary>
        /// Returns the three current search inputs as out parameters, read straight from the
        /// controls in the same order findButton_Click passes them to the presenter.
        /// </summary>
        private void SearchParametersRetriever(out string tagId, out string description, out string tagType)
        {
            tagId = this.objectNumberTextBox.Text;
            description = this.descriptionTextBox.Text;
            tagType = this.objectTypeComboBox.Text;
        }
        #endregion

        /// <summary>
        /// Standard designer dispose: it releases the component container, which owns both binding
        /// sources, before the base form disposes its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Designer-built layout. It places the search inputs in a group box above a split
        /// container, with the found grid and its link buttons in one half and the referenced grid
        /// and its buttons in the other. Both grids are read-only, select whole rows and run in
        /// virtual mode, so their unbound image cells come from the CellValueNeeded handlers wired
        /// here. Find is the accept button and Close the cancel button.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Tags4TagLinkManagerForm));
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle6 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle7 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle8 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle9 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle10 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle11 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle12 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle13 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle14 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle15 = new DataGridViewCellStyle();
            this.splitContainer3 = new SplitContainer();
            this.splitContainer2 = new SplitContainer();
            this.objectNumberTextBox = new TextBox();
            this.lbName = new Label();
            this.descriptionTextBox = new TextBox();
            this.descriptionSearchScopeLabel = new Label();
            this.globalSearchScopeLabel = new Label();
            this.nextButton = new Button();
            this.findButton = new Button();
            this.objectTypeComboBox = new ComboBox();
            this.lbIndication = new Label();
            this.splitContainer1 = new SplitContainer();
            this.createIncomingLinksButton = new Button();
            this.foundDataGridView = new DataGridView();
            this.foundStatusImageColumn = new DataGridViewImageColumn();
            this.foundIncomingLinkingStateColumn = new DataGridViewImageColumn();
            this.foundOutgoingLinkingStateColumn = new DataGridViewImageColumn();
            this.foundBindingSource = new BindingSource(this.components);
            this.createOutgoingLinksButton = new Button();
            this.showAllFoundLabel = new LinkLabel();
            this.foundItemCounterLabel = new Label();
            this.label4 = new Label();
            this.label3 = new Label();
            this.label2 = new Label();
            this.label1 = new Label();
            this.referencedDataGridView = new DataGridView();
            this.referencedStatusImageColumn = new DataGridViewImageColumn();
            this.referencedDirectionIconColumn = new DataGridViewImageColumn();
            this.referencedBindingSource = new BindingSource(this.components);
            this.panel1 = new Panel();
            this.closeButton = new Button();
            this.newObjectButton = new Button();
            this.removeLinkButton = new Button();
            this.showAllReferencedLabel = new LinkLabel();
            this.referencedItemCounterLabel = new Label();
            this.groupBox1 = new GroupBox();
            this.dataGridViewImageColumn1 = new DataGridViewImageColumn();
            this.dataGridViewImageColumn2 = new DataGridViewImageColumn();
            this.dataGridViewImageColumn3 = new DataGridViewImageColumn();
            this.dataGridViewImageColumn4 = new DataGridViewImageColumn();
            this.dataGridViewImageColumn5 = new DataGridViewImageColumn();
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
            // 
            // splitContainer3.Panel1
            // 
            resources.ApplyResources(this.splitContainer3.Panel1, "splitContainer3.Panel1");
            this.splitContainer3.Panel1.Controls.Add(this.splitContainer2);
            // 
            // splitContainer3.Panel2
            // 
            resources.ApplyResources(this.splitContainer3.Panel2, "splitContainer3.Panel2");
            this.splitContainer3.Panel2.Controls.Add(this.nextButton);
            this.splitContainer3.Panel2.Controls.Add(this.findButton);
            this.splitContainer3.Panel2.Controls.Add(this.objectTypeComboBox);
            this.splitContainer3.Panel2.Controls.Add(this.lbIndication);
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            resources.ApplyResources(this.splitContainer2.Panel1, "splitContainer2.Panel1");
            this.splitContainer2.Panel1.Controls.Add(this.objectNumberTextBox);
            this.splitContainer2.Panel1.Controls.Add(this.lbName);
            // 
            // splitContainer2.Panel2
            // 
            resources.ApplyResources(this.splitContainer2.Panel2, "splitContainer2.Panel2");
            this.splitContainer2.Panel2.Controls.Add(this.descriptionTextBox);
            this.splitContainer2.Panel2.Controls.Add(this.descriptionSearchScopeLabel);
            this.splitContainer2.Panel2.Controls.Add(this.globalSearchScopeLabel);
            // 
            // objectNumberTextBox
            // 
            resources.ApplyResources(this.objectNumberTextBox, "objectNumberTextBox");
            this.objectNumberTextBox.Name = "objectNumberTextBox";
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
            this.descriptionTextBox.Name = "descriptionTextBox";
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
            resources.ApplyResources(this.objectTypeComboBox, "objectTypeComboBox");
            this.objectTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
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
            // 
            // splitContainer1.Panel1
            // 
            resources.ApplyResources(this.splitContainer1.Panel1, "splitContainer1.Panel1");
            this.splitContainer1.Panel1.Controls.Add(this.createIncomingLinksButton);
            this.splitContainer1.Panel1.Controls.Add(this.foundDataGridView);
            this.splitContainer1.Panel1.Controls.Add(this.createOutgoingLinksButton);
            this.splitContainer1.Panel1.Controls.Add(this.showAllFoundLabel);
            this.splitContainer1.Panel1.Controls.Add(this.foundItemCounterLabel);
            this.splitContainer1.Panel1.Controls.Add(this.label4);
            this.splitContainer1.Panel1.Controls.Add(this.label3);
            this.splitContainer1.Panel1.Controls.Add(this.label2);
            this.splitContainer1.Panel1.Controls.Add(this.label1);
            // 
            // splitContainer1.Panel2
            // 
            resources.ApplyResources(this.splitContainer1.Panel2, "splitContainer1.Panel2");
            this.splitContainer1.Panel2.Controls.Add(this.referencedDataGridView);
            this.splitContainer1.Panel2.Controls.Add(this.panel1);
            this.splitContainer1.Panel2.Controls.Add(this.showAllReferencedLabel);
            this.splitContainer1.Panel2.Controls.Add(this.referencedItemCounterLabel);
            // 
            // createIncomingLinksButton
            // 
            resources.ApplyResources(this.createIncomingLinksButton, "createIncomingLinksButton");
            this.createIncomingLinksButton.Name = "createIncomingLinksButton";
            this.createIncomingLinksButton.UseVisualStyleBackColor = true;
            this.createIncomingLinksButton.Click += new EventHandler(this.createIncomingLinksButton_Click);
            // 
            // foundDataGridView
            // 
            resources.ApplyResources(this.foundDataGridView, "foundDataGridView");
            this.foundDataGridView.AllowUserToAddRows = false;
            this.foundDataGridView.AllowUserToDeleteRows = false;
            this.foundDataGridView.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = Color.Lavender;
            this.foundDataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.foundDataGridView.AutoGenerateColumns = false;
            this.foundDataGridView.BackgroundColor = SystemColors.Window;
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = SystemColors.Control;
            dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle2.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            this.foundDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.foundDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.foundDataGridView.Columns.AddRange(new DataGridViewColumn[] {
            this.foundStatusImageColumn,
            this.foundIncomingLinkingStateColumn,
            this.foundOutgoingLinkingStateColumn});
            this.foundDataGridView.DataSource = this.foundBindingSource;
            dataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = SystemColors.Window;
            dataGridViewCellStyle6.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle6.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle6.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = DataGridViewTriState.False;
            this.foundDataGridView.DefaultCellStyle = dataGridViewCellStyle6;
            this.foundDataGridView.GridColor = SystemColors.ControlLight;
            this.foundDataGridView.Name = "foundDataGridView";
            this.foundDataGridView.ReadOnly = true;
            this.foundDataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.foundDataGridView.RowTemplate.Height = 24;
            this.foundDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.foundDataGridView.VirtualMode = true;
            this.foundDataGridView.CellErrorTextNeeded += new DataGridViewCellErrorTextNeededEventHandler(this.foundDataGridView_CellErrorTextNeeded);
            this.foundDataGridView.CellFormatting += new DataGridViewCellFormattingEventHandler(this.foundDataGridView_CellFormatting);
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
            // foundIncomingLinkingStateColumn
            // 
            dataGridViewCellStyle4.NullValue = resources.GetObject("dataGridViewCellStyle4.NullValue");
            this.foundIncomingLinkingStateColumn.DefaultCellStyle = dataGridViewCellStyle4;
            this.foundIncomingLinkingStateColumn.Frozen = true;
            resources.ApplyResources(this.foundIncomingLinkingStateColumn, "foundIncomingLinkingStateColumn");
            this.foundIncomingLinkingStateColumn.Name = "foundIncomingLinkingStateColumn";
            this.foundIncomingLinkingStateColumn.ReadOnly = true;
            // 
            // foundOutgoingLinkingStateColumn
            // 
            dataGridViewCellStyle5.NullValue = resources.GetObject("dataGridViewCellStyle5.NullValue");
            this.foundOutgoingLinkingStateColumn.DefaultCellStyle = dataGridViewCellStyle5;
            this.foundOutgoingLinkingStateColumn.Frozen = true;
            resources.ApplyResources(this.foundOutgoingLinkingStateColumn, "foundOutgoingLinkingStateColumn");
            this.foundOutgoingLinkingStateColumn.Name = "foundOutgoingLinkingStateColumn";
            this.foundOutgoingLinkingStateColumn.ReadOnly = true;
            // 
            // createOutgoingLinksButton
            // 
            resources.ApplyResources(this.createOutgoingLinksButton, "createOutgoingLinksButton");
            this.createOutgoingLinksButton.Name = "createOutgoingLinksButton";
            this.createOutgoingLinksButton.UseVisualStyleBackColor = true;
            this.createOutgoingLinksButton.Click += new EventHandler(this.createOutgoingLinksButton_Click);
            // 
            // showAllFoundLabel
            // 
            resources.ApplyResources(this.showAllFoundLabel, "showAllFoundLabel");
            this.showAllFoundLabel.Name = "showAllFoundLabel";
            this.showAllFoundLabel.TabStop = true;
            this.showAllFoundLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(this.showAllFoundLabel_LinkClicked);
            // 
            // foundItemCounterLabel
            // 
            resources.ApplyResources(this.foundItemCounterLabel, "foundItemCounterLabel");
            this.foundItemCounterLabel.Name = "foundItemCounterLabel";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Image = AssetManagement_UI_Tags4Tag.Outgoing_Regular_img;
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Image = AssetManagement_UI_Tags4Tag.Incoming_Regular_img;
            this.label1.Name = "label1";
            // 
            // referencedDataGridView
            // 
            resources.ApplyResources(this.referencedDataGridView, "referencedDataGridView");
            this.referencedDataGridView.AllowUserToAddRows = false;
            this.referencedDataGridView.AllowUserToDeleteRows = false;
            this.referencedDataGridView.AllowUserToResizeRows = false;
            dataGridViewCellStyle7.BackColor = Color.FromArgb(224, 224, 224);
            this.referencedDataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle7;
            this.referencedDataGridView.AutoGenerateColumns = false;
            this.referencedDataGridView.BackgroundColor = SystemColors.Window;
            dataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle8.BackColor = SystemColors.Control;
            dataGridViewCellStyle8.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle8.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle8.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle8.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle8.WrapMode = DataGridViewTriState.False;
            this.referencedDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle8;
            this.referencedDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.referencedDataGridView.Columns.AddRange(new DataGridViewColumn[] {
            this.referencedStatusImageColumn,
            this.referencedDirectionIconColumn});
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
            dataGridViewCellStyle9.NullValue = resources.GetObject("dataGridViewCellStyle9.NullValue");
            this.referencedStatusImageColumn.DefaultCellStyle = dataGridViewCellStyle9;
            this.referencedStatusImageColumn.Frozen = true;
            resources.ApplyResources(this.referencedStatusImageColumn, "referencedStatusImageColumn");
            this.referencedStatusImageColumn.Name = "referencedStatusImageColumn";
            this.referencedStatusImageColumn.ReadOnly = true;
            // 
            // referencedDirectionIconColumn
            // 
            dataGridViewCellStyle10.NullValue = resources.GetObject("dataGridViewCellStyle10.NullValue");
            this.referencedDirectionIconColumn.DefaultCellStyle = dataGridViewCellStyle10;
            this.referencedDirectionIconColumn.Frozen = true;
            resources.ApplyResources(this.referencedDirectionIconColumn, "referencedDirectionIconColumn");
            this.referencedDirectionIconColumn.Name = "referencedDirectionIconColumn";
            this.referencedDirectionIconColumn.ReadOnly = true;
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
            resources.ApplyResources(this.closeButton, "closeButton");
            this.closeButton.DialogResult = DialogResult.Cancel;
            this.closeButton.Name = "closeButton";
            this.closeButton.UseVisualStyleBackColor = true;
            // 
            // newObjectButton
            // 
            resources.ApplyResources(this.newObjectButton, "newObjectButton");
            this.newObjectButton.Name = "newObjectButton";
            this.newObjectButton.UseVisualStyleBackColor = true;
            // 
            // removeLinkButton
            // 
            resources.ApplyResources(this.removeLinkButton, "removeLinkButton");
            this.removeLinkButton.Name = "removeLinkButton";
            this.removeLinkButton.UseVisualStyleBackColor = true;
            this.removeLinkButton.Click += new EventHandler(this.removeLinkButton_Click);
            // 
            // showAllReferencedLabel
            // 
            resources.ApplyResources(this.showAllReferencedLabel, "showAllReferencedLabel");
            this.showAllReferencedLabel.Name = "showAllReferencedLabel";
            this.showAllReferencedLabel.TabStop = true;
            this.showAllReferencedLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(this.showAllReferencedLabel_LinkClicked);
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
            dataGridViewCellStyle11.NullValue = resources.GetObject("dataGridViewCellStyle11.NullValue");
            this.dataGridViewImageColumn1.DefaultCellStyle = dataGridViewCellStyle11;
            this.dataGridViewImageColumn1.Frozen = true;
            resources.ApplyResources(this.dataGridViewImageColumn1, "dataGridViewImageColumn1");
            this.dataGridViewImageColumn1.Image = ((Image)(resources.GetObject("dataGridViewImageColumn1.Image")));
            this.dataGridViewImageColumn1.Name = "dataGridViewImageColumn1";
            // 
            // dataGridViewImageColumn2
            // 
            dataGridViewCellStyle12.NullValue = resources.GetObject("dataGridViewCellStyle12.NullValue");
            this.dataGridViewImageColumn2.DefaultCellStyle = dataGridViewCellStyle12;
            this.dataGridViewImageColumn2.Frozen = true;
            resources.ApplyResources(this.dataGridViewImageColumn2, "dataGridViewImageColumn2");
            this.dataGridViewImageColumn2.Name = "dataGridViewImageColumn2";
            // 
            // dataGridViewImageColumn3
            // 
            dataGridViewCellStyle13.NullValue = resources.GetObject("dataGridViewCellStyle13.NullValue");
            this.dataGridViewImageColumn3.DefaultCellStyle = dataGridViewCellStyle13;
            this.dataGridViewImageColumn3.Frozen = true;
            resources.ApplyResources(this.dataGridViewImageColumn3, "dataGridViewImageColumn3");
            this.dataGridViewImageColumn3.Name = "dataGridViewImageColumn3";
            // 
            // dataGridViewImageColumn4
            // 
            dataGridViewCellStyle14.NullValue = resources.GetObject("dataGridViewCellStyle14.NullValue");
            this.dataGridViewImageColumn4.DefaultCellStyle = dataGridViewCellStyle14;
            this.dataGridViewImageColumn4.Frozen = true;
            resources.ApplyResources(this.dataGridViewImageColumn4, "dataGridViewImageColumn4");
            this.dataGridViewImageColumn4.Name = "dataGridViewImageColumn4";
            // 
            // dataGridViewImageColumn5
            // 
            dataGridViewCellStyle15.NullValue = resources.GetObject("dataGridViewCellStyle15.NullValue");
            this.dataGridViewImageColumn5.DefaultCellStyle = dataGridViewCellStyle15;
            this.dataGridViewImageColumn5.Frozen = true;
            resources.ApplyResources(this.dataGridViewImageColumn5, "dataGridViewImageColumn5");
            this.dataGridViewImageColumn5.Name = "dataGridViewImageColumn5";
            // 
            // Tags4TagLinkManagerForm
            // 
            this.AcceptButton = this.findButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.None;
            this.CancelButton = this.closeButton;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.groupBox1);
            this.Name = "Tags4TagLinkManagerForm";
            this.FormClosing += new FormClosingEventHandler(this.LinkManagerForm_FormClosing);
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
