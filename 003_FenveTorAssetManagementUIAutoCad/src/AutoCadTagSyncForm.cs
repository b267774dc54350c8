/*
 * Shows the presenter's tag table in a read-only grid and turns each button into a presenter call
 * on the chosen rows, showing returned per-row errors and thrown exceptions in message boxes. The
 * grid is bound once, at construction, to the presenter's Data table, and custom columns are
 * filled lazily during cell formatting. Data is first loaded in the Shown handler, after the
 * presenter gets this window as owner. Link, unlink, create and assign check the edit privilege
 * first and pass only rows the presenter accepts.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using FenveTor.AssetManagement.Common;

using GridDataSet = FenveTor.AssetManagement.UI.ModelsGridDataSet;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  /// <summary>
  /// The tag sync dialog: the presenter's rows in a grid and one button per presenter command. The
  /// commands work on the selected rows (none is selected after a refresh); link, unlink, create and
  /// the report work on all rows when none is selected. Closing the dialog does not dispose it; disposing it disposes the presenter.
  /// </summary>
  public class AutoCadTagSyncForm : Form
  {
    private readonly IAutoCadTagSyncPresenter presenter;
    private readonly DataGridView grid = new DataGridView();
    private readonly ComboBox reportTemplates = new ComboBox();

    // Columns of the data set the grid shows, besides the custom ones.
    private static readonly string[] shownColumns = { "Id", "Status", "Type", "ObjectDisplayName", "Referenced", "ExistsInFile" };

    /// <summary>
    /// A null presenter throws ArgumentNullException. Any exception while building the controls,
    /// including reading the presenter's table, is wrapped in AssetManagementException.
    /// </summary>
    public AutoCadTagSyncForm(IAutoCadTagSyncPresenter presenter)
    {
      if (presenter == null) throw new ArgumentNullException("presenter");

      try
      {
        this.presenter = presenter;
        this.InitializeComponent();
      }
      catch (Exception e)
      {
        throw new AssetManagementException(AssetManagement_UI_AutoCadTagSync.AutoCadTagSynchForm_ErrorMessage_CannotCreateObject, e);
      }
    }

    /// <summary>
    /// Grid columns are the fixed shownColumns followed by every table column whose extended
    /// property under the presenter's CustomColumnAttributeName is true. Each grid column's Tag
    /// records whether it is custom, and OnCellFormatting unboxes it. Bool columns become check
    /// boxes. The filling grid is added before the top-docked button bar so the bar is laid out
    /// first.
    /// </summary>
    private void InitializeComponent()
    {
      this.Text = "AutoCAD Tag Synchronization";
      this.Width = 900;
      this.Height = 560;
      this.StartPosition = FormStartPosition.CenterParent;

      var buttons = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };

      buttons.Controls.Add(this.NewButton("Refresh", "Refresh", this.OnRefresh));
      buttons.Controls.Add(this.NewButton("Link", "Link", this.OnLink));
      buttons.Controls.Add(this.NewButton("Unlink", "Unlink", this.OnUnlink));
      buttons.Controls.Add(this.NewButton("Create", "Create Objects", this.OnCreate));
      buttons.Controls.Add(this.NewButton("Assign", "Assign Tag", this.OnAssign));
      buttons.Controls.Add(this.NewButton("Zoom", "Zoom", this.OnZoom));
      buttons.Controls.Add(this.NewButton("Edit", "Edit Object", this.OnEdit));
      buttons.Controls.Add(this.NewButton("Hotspots", "Update Hotspots", this.OnUpdateHotspots));
      this.reportTemplates.Name = "ReportTemplates";
      this.reportTemplates.DropDownStyle = ComboBoxStyle.DropDownList;
      this.reportTemplates.Width = 160;
      buttons.Controls.Add(this.reportTemplates);
      buttons.Controls.Add(this.NewButton("Report", "Report", this.OnReport));

      this.grid.Name = "Tags";
      this.grid.Dock = DockStyle.Fill;
      this.grid.ReadOnly = true;
      this.grid.AllowUserToAddRows = false;
      this.grid.AllowUserToDeleteRows = false;
      this.grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
      this.grid.AutoGenerateColumns = false;

      var table = this.presenter.Data;

      var customColumns = table.Columns.Cast<DataColumn>().Where(c => c.ExtendedProperties[this.presenter.CustomColumnAttributeName] as bool? == true);

      foreach (var column in shownColumns.Select(name => table.Columns[name]).Concat(customColumns))
      {
        var custom = !shownColumns.Contains(column.ColumnName);

        var gridColumn = (column.DataType == typeof(bool)) ? (DataGridViewColumn)new DataGridViewCheckBoxColumn() : new DataGridViewTextBoxColumn();

        gridColumn.Name = column.ColumnName;
        gridColumn.DataPropertyName = column.ColumnName;
        gridColumn.HeaderText = column.Caption;
        gridColumn.Tag = custom;
        this.grid.Columns.Add(gridColumn);
      }

      this.grid.DataSource = table;
      this.grid.CellFormatting += this.OnCellFormatting;

      this.Controls.Add(this.grid);
      this.Controls.Add(buttons);
      this.Shown += this.OnShown;
    }

    private Button NewButton(string name, string text, EventHandler click)
    {
      var button = new Button { Name = name, Text = text, AutoSize = true };

      button.Click += click;

      return button;
    }

    /// <summary>
    /// The form owns the presenter: an explicit dispose disposes it, while a call with disposing
    /// false leaves it alone.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        this.presenter.Dispose();
      }

      base.Dispose(disposing);
    }

    #region Rows

    /// <summary>
    /// Returns null for a grid row not bound to a DataRowView, or bound to a row that is not a
    /// TagRow; callers filter those out.
    /// </summary>
    private static GridDataSet.TagRow RowOf(DataGridViewRow gridRow)
    {
      var view = gridRow.DataBoundItem as DataRowView;

      return (view != null) ? view.Row as GridDataSet.TagRow : null;
    }

    /// <summary>
    /// The selected rows in grid order.
    /// </summary>
    private IList<GridDataSet.TagRow> SelectedRows()
    {
      // The selection collection is not ordered by row position, so rows are sorted by Index to
      // follow the grid's current display order.
      return this.grid.SelectedRows.Cast<DataGridViewRow>().OrderBy(r => r.Index).Select(RowOf).Where(r => r != null).ToList();
    }

    /// <summary>
    /// All rows in grid order.
    /// </summary>
    private IList<GridDataSet.TagRow> AllRows()
    {
      return this.grid.Rows.Cast<DataGridViewRow>().Select(RowOf).Where(r => r != null).ToList();
    }

    /// <summary>
    /// The selected rows the operation applies to; with none selected, all rows once the user agrees.
    /// Null when there is nothing to do.
    /// </summary>
    private IList<GridDataSet.TagRow> RowsFor(Func<GridDataSet.TagRow, bool> isApplicable, string noSelectionMessage)
    {
      var rows = this.SelectedRows();

      // With nothing selected, the user must confirm using the whole grid; Cancel returns null and
      // nothing runs. Example: 0 selected, OK, 10 rows of which 4 pass isApplicable gives those 4.
      if (rows.Count == 0)
      {
        if (this.Ask(noSelectionMessage) != DialogResult.OK)
          return null;

        rows = this.AllRows();
      }

      var applicable = rows.Where(isApplicable).ToList();

      // This holds for both the selected and the all-rows case: rows exist but none fits, so the
      // user is told and null is returned.
      if (applicable.Count == 0)
      {
        this.Tell(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoItemsApplicableForTheOperation);

        return null;
      }

      return applicable;
    }

    /// <summary>
    /// The one selected row, if the operation applies to it; otherwise null after telling why.
    /// </summary>
    private GridDataSet.TagRow SingleRowFor(Func<GridDataSet.TagRow, bool> isApplicable)
    {
      var rows = this.SelectedRows();

      // Zero rows and several rows get different messages; for example, 3 selected rows yield the
      // one-object-only message.
      if (rows.Count != 1)
      {
        this.Tell(rows.Count == 0
          ? AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoSelectedItems
          : AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_OperationIsAllowedOnlyForOneSelectedObject);

        return null;
      }

      if (!isApplicable(rows[0]))
      {
        this.Tell(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoItemsApplicableForTheOperation);

        return null;
      }

      return rows[0];
    }

    /// <summary>
    /// Returns the presenter's privilege flag, showing a message when it is false.
    /// </summary>
    private bool CheckEditPrivilege()
    {
      if (!this.presenter.UserHasEditPrivilege)
      {
        this.Tell(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_UserHasNotPrivilegeToManageCurrentDocumentLinks);
      }

      return this.presenter.UserHasEditPrivilege;
    }

    #endregion

    #region Messages

    private void Tell(string message)
    {
      MessageBox.Show(this, message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
    }

    private DialogResult Ask(string message)
    {
      return MessageBox.Show(this, message, this.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
    }

    /// <summary>
    /// The format must hold as many placeholders as there are args. Refresh and hotspot errors pass
    /// the dialog title and the message; the others pass just the message.
    /// </summary>
    private void ShowError(string format, params object[] args)
    {
      MessageBox.Show(this, String.Format(format, args), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
    }

    /// <summary>
    /// Shows the errors a command returned per row, if any.
    /// </summary>
    private void ShowErrors(string format, IEnumerable<AssetManagementException> errors)
    {
      // A null sequence and null entries are skipped. The remaining messages, each with its inner
      // messages, are joined by newlines into the format's single argument.
      var messages = (errors ?? Enumerable.Empty<AssetManagementException>()).Where(e => e != null).Select(e => ExceptionMessageBuilder.GetMessageWithInner(e)).ToList();

      // When no errors remain, no box is shown at all.
      if (messages.Count > 0)
      {
        this.ShowError(format, String.Join(Environment.NewLine, messages));
      }
    }

    #endregion

    #region Event handlers

    /// <summary>
    /// The owner window is set before the first refresh, and the selection is cleared after it so
    /// commands start with nothing selected. An exception here skips loading the report templates.
    /// </summary>
    private void OnShown(object sender, EventArgs e)
    {
      try
      {
        this.presenter.SetOwnerWindow(this);
        this.presenter.RefreshData(this);
        this.grid.ClearSelection();
        this.LoadReportTemplates();
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ErrorDuringShown, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void LoadReportTemplates()
    {
      var templates = this.presenter.GetReportTemplates() ?? Enumerable.Empty<KeyValuePair<string, string>>();

      // The first entry, with no template, makes a plain workbook.
      this.reportTemplates.DisplayMember = "Value";
      this.reportTemplates.ValueMember = "Key";
      // The empty key of the first entry is what OnReport passes as the template when that entry
      // is chosen; a null template list from the presenter leaves only this entry.
      this.reportTemplates.DataSource = new[] { new KeyValuePair<string, string>(String.Empty, "(no template)") }.Concat(templates).ToList();
    }

    /// <summary>
    /// Custom column values are asked of the presenter when a row is first shown.
    /// </summary>
    private void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
    {
      // Header cells (row index -1) and fixed columns are skipped; the bool Tag set in
      // InitializeComponent tells custom from fixed.
      if (e.RowIndex < 0 || !(bool)this.grid.Columns[e.ColumnIndex].Tag)
        return;

      var row = RowOf(this.grid.Rows[e.RowIndex]);

      // Rows already marked as populated are skipped.
      if (row == null || row.CustomDataIsPopulated)
        return;

      try
      {
        this.presenter.PopulateCustomColumns(row);
      }
      catch (AssetManagementException ex)
      {
        // Only AssetManagementException is caught and stored as the row's error; any other
        // exception leaves the handler.
        row.RowError = ExceptionMessageBuilder.GetMessageWithInner(ex);
      }

      // The cell value was read before population, so it is replaced with the row's current value
      // for this column.
      e.Value = row[this.grid.Columns[e.ColumnIndex].DataPropertyName];
    }

    private void OnRefresh(object sender, EventArgs e)
    {
      try
      {
        this.presenter.RefreshData(this);
        this.grid.ClearSelection();
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_TagExtractionFailed, this.Text, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void OnLink(object sender, EventArgs e)
    {
      if (!this.CheckEditPrivilege())
        return;

      // Rows the presenter does not consider linkable are dropped before the call; unlink and
      // create follow the same privilege, selection and error flow.
      var rows = this.RowsFor(this.presenter.IsRowApplicableForLink, AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoSelectedReferences);

      if (rows == null)
        return;

      try
      {
        // Per-row failures come back as returned errors and share one box; an exception from the
        // call itself gets its own box with the same format.
        this.ShowErrors(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ReferencesCreationFailed, this.presenter.Link(rows, this));
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ReferencesCreationFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void OnUnlink(object sender, EventArgs e)
    {
      if (!this.CheckEditPrivilege())
        return;

      var rows = this.RowsFor(this.presenter.IsRowApplicableForUnlink, AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoSelectedReferences);

      if (rows == null)
        return;

      try
      {
        this.ShowErrors(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ReferencesRemovingFailed, this.presenter.Unlink(rows, this));
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ReferencesRemovingFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void OnCreate(object sender, EventArgs e)
    {
      if (!this.CheckEditPrivilege())
        return;

      var rows = this.RowsFor(this.presenter.IsRowApplicableForCreateNewObjects, AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoSelectedObjects);

      if (rows == null)
        return;

      try
      {
        this.ShowErrors(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_NewObjectsCreationFailed, this.presenter.CreateNewObjects(rows, this));
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_NewObjectsCreationFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    /// <summary>
    /// Assign takes two selected rows: a vault-only object and a drawing object.
    /// </summary>
    private void OnAssign(object sender, EventArgs e)
    {
      if (!this.CheckEditPrivilege())
        return;

      // Assign uses only the selection, with no fallback to all rows; whether the selected set
      // fits is left to the presenter.
      var rows = this.SelectedRows();

      if (!this.presenter.IsRowsApplicableForAssign(rows))
      {
        this.Tell(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ThereAreNoItemsApplicableForTheOperation);

        return;
      }

      try
      {
        this.ShowErrors(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_AssignTagToDrawingObjectFailed, this.presenter.Assign(rows, this));
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_AssignTagToDrawingObjectFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void OnZoom(object sender, EventArgs e)
    {
      // Zoom and edit need exactly one applicable selected row, and neither checks the edit
      // privilege.
      var row = this.SingleRowFor(this.presenter.IsRowApplicableForZoomToDrawingObject);

      if (row == null)
        return;

      try
      {
        this.presenter.ZoomToDrawingObject(row, this);
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ZoomingToDrawingObjectFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void OnEdit(object sender, EventArgs e)
    {
      var row = this.SingleRowFor(this.presenter.IsRowApplicableForEditObject);

      if (row == null)
        return;

      try
      {
        this.presenter.EditObject(row, this);
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ObjectEditFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    private void OnUpdateHotspots(object sender, EventArgs e)
    {
      try
      {
        this.presenter.UpdateHotspots(this);
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_HotspotsUpdateFailed, this.Text, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    /// <summary>
    /// Reports the selected rows, or all rows, in the grid's sort order, to the chosen template.
    /// </summary>
    private void OnReport(object sender, EventArgs e)
    {
      var rows = this.SelectedRows();

      // Unlike link, unlink and create, an empty selection falls back to all rows without asking.
      if (rows.Count == 0)
      {
        rows = this.AllRows();
      }

      try
      {
        // The sort column's data name is passed, or null when the grid is unsorted; the descending
        // flag is false for an unsorted or ascending grid.
        this.presenter.SendReportToExcel(
          this.reportTemplates.SelectedValue as string,
          rows,
          (this.grid.SortedColumn != null) ? this.grid.SortedColumn.DataPropertyName : null,
          this.grid.SortOrder == SortOrder.Descending,
          this);
      }
      catch (Exception ex)
      {
        this.ShowError(AssetManagement_UI_AutoCadTagSync.AutoCadTagSyncForm_ErrorMessage_ReportGenerationFailed, ExceptionMessageBuilder.GetMessageWithInner(ex));
      }
    }

    #endregion
  }
}
