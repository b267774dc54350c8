using System.Collections.Generic;
using System.Windows.Forms;

using FenveTor.AssetManagement.Common;

using GridDataSet = FenveTor.AssetManagement.UI.ModelsGridDataSet;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  /// <summary>
  /// Actions the tag sync dialog calls on its data, each paired with a check of whether the
  /// selected rows allow it.
  /// </summary>
  public interface IAutoCadTagSyncPresenter : System.IDisposable
  {
    // Gets the associated data of this object.
    GridDataSet.TagDataTable Data { get; }

    string CustomColumnAttributeName { get; }

    void RefreshData(IWin32Window hostWindow);
    void PopulateCustomColumns(GridDataSet.TagRow row);
    bool UserHasEditPrivilege { get; }
    /// <summary>
    /// Returns the errors met per row instead of stopping at the first one.
    /// </summary>
    IEnumerable<AssetManagementException> Assign(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow);
    /// <summary>
    /// Determines whether the behavior should be possible on all the selected rows.
    /// </summary>
    /// <param name="rows">The selected rows.</param>
    bool IsRowsApplicableForAssign(IList<GridDataSet.TagRow> rows);
    /// <summary>
    /// Overloads with a host window take a parent for any windows they show; the plain ones take
    /// none.
    /// </summary>
    IEnumerable<AssetManagementException> Link(IList<GridDataSet.TagRow> rows);
    IEnumerable<AssetManagementException> Link(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow);
    /// <summary>
    /// Determines whether the behavior should be possible on the selected row.
    /// </summary>
    /// <param name="row">A grid row</param>
    bool IsRowApplicableForLink(GridDataSet.TagRow row);
    IEnumerable<AssetManagementException> Unlink(IList<GridDataSet.TagRow> rows);
    IEnumerable<AssetManagementException> Unlink(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow);
    /// <summary>
    /// Determines whether the behavior should be possible on the selected row.
    /// </summary>
    /// <param name="row">A grid row</param>
    bool IsRowApplicableForUnlink(GridDataSet.TagRow row);
    IEnumerable<AssetManagementException> CreateNewObjects(IList<GridDataSet.TagRow> rows, IWin32Window hostWindow);
    /// <summary>
    /// Determines whether the behavior should be possible on the selected row.
    /// </summary>
    /// <param name="row">A grid row</param>
    bool IsRowApplicableForCreateNewObjects(GridDataSet.TagRow row);

    /// <summary>
    /// The caller window lets the presenter place or restore windows around the zoom.
    /// </summary>
    void ZoomToDrawingObject(GridDataSet.TagRow row, IWin32Window caller);
    bool IsRowApplicableForZoomToDrawingObject(GridDataSet.TagRow row);

    void EditObject(GridDataSet.TagRow row, IWin32Window caller);
    bool IsRowApplicableForEditObject(GridDataSet.TagRow row);

    IEnumerable<KeyValuePair<string, string>> GetReportTemplates();
    /// <summary>
    /// Sort column and direction set the order of rows in the report; templateId picks one of the
    /// keys returned by GetReportTemplates.
    /// </summary>
    void SendReportToExcel(
      string templateId, IList<GridDataSet.TagRow> rows,
      string sortColumnName, bool descendingSort,
      IWin32Window hostWindow);

    /// <summary>
    /// Refreshes the drawing's hotspots, with the window as parent for any progress or error
    /// display.
    /// </summary>
    void UpdateHotspots(IWin32Window hostWindow);
    void SetOwnerWindow(IWin32Window ownerWin);
  }
}
