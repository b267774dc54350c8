using System.Collections.Generic;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;

namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Presenter behind the tag synchronizer view. Each action has a matching IsRowApplicableFor
    /// check that the view can use to filter rows before passing them in. Disposable, so the owner
    /// must dispose it when the view closes.
    /// </summary>
    public interface IAutoCadTagSynchronizerPresenter: System.IDisposable
    {
        /// <summary>
        /// User was allowed to edit the current item is allowed
        /// </summary>
        bool UserHasEditPrivilege { get; }
        /// <summary>
        /// Refreshes the state of this object.
        /// </summary>
        void RefreshData();

        /// <summary>
        /// Refreshes the state of this object.
        /// </summary>
        /// <param name="hostWindow">For any user interaction that is needed, such as showing any error messages, the specified form is used as the parent window.</param>
        void RefreshData(IWin32Window hostWindow);
        /// <summary>
        /// The tag table that every action reads its rows from. Refresh the data after linking,
        /// unlinking or creating so the row states stay current. The setter lets the view replace
        /// the table wholesale.
        /// </summary>
        AutoCadTagSynchronizerDataSet.TagDataTable Data { get; set; }
        /// <summary>
        /// Attempts to link the objects defined by the selected rows in the data set to AutoCAD.
        /// </summary>
        /// <param name="rows">The data set rows to link.</param>
        /// <returns>A collection of exceptions (or an empty collection if there were no exceptions.) </returns>
        IEnumerable<AssetManagementException> Link(IList<AutoCadTagSynchronizerDataSet.TagRow> rows);
        /// <summary>
        /// Attempts to link the objects defined by the selected rows in the data set to AutoCAD.
        /// </summary>
        /// <param name="rows">The data set rows to link.</param>
        /// <param name="hostWindow">The parent window.</param>
        /// <returns>A collection of exceptions (or an empty collection if there were no exceptions.)</returns>
        IEnumerable<AssetManagementException> Link(IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IWin32Window hostWindow);
        /// <summary>Determines whether the specified row is applicable for linking. </summary>
        /// <param name="row">The row.</param>
        /// <returns>
        /// 	True if the row is applicable for linking.
        /// </returns>
        bool IsRowApplicableForLink(AutoCadTagSynchronizerDataSet.TagRow row);
        /// <summary>
        /// Attempts to unlink the objects defined by the selected rows in the data set from AutoCAD.
        /// </summary>
        /// <param name="rows">The rows to unlink.</param>
        /// <returns>A collection of exceptions (or an empty collection if there were no exceptions.) </returns>
        IEnumerable<AssetManagementException> Unlink(IList<AutoCadTagSynchronizerDataSet.TagRow> rows);
        /// <summary>
        /// Attempts to unlink the objects defined by the selected rows in the data set from AutoCAD.
        /// </summary>
        /// <param name="rows">The rows to unlink.</param>
        /// <param name="hostWindow">The parent window.</param>
        /// <returns>A collection of exceptions (or an empty collection if there were no exceptions.) </returns>
        IEnumerable<AssetManagementException> Unlink(IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IWin32Window hostWindow);
        /// <summary>Determines whether the specified row is applicable for unlinking. </summary>
        /// <param name="row">The row.</param>
        /// <returns>
        /// 	True if the row is applicable for unlinking.
        /// </returns>
        bool IsRowApplicableForUnlink(AutoCadTagSynchronizerDataSet.TagRow row);

        /// <summary>
        /// Attempts to create the objects defined by the selected rows in the data set as new objects in Asset Management.
        /// </summary>
        /// <param name="rows">The data set rows to create.</param>
        /// <param name="hostWindow">The parent form of created Enterprise Data Transfer Tool </param>
        /// <returns>A collection detailing the errors encountered while creating the objects (or an empty collection if there were no issues.) </returns>
        IEnumerable<AssetManagementException> CreateNewObjects(IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IWin32Window hostWindow);
        /// <summary>Determines whether the specified row is applicable for creating as a new object in Asset Management. </summary>
        /// <param name="row">The row.</param>
        /// <returns>
        /// 	True if the row is applicable for creating as a new object in Asset Management.
        /// </returns>
        bool IsRowApplicableForCreateNewObjects(AutoCadTagSynchronizerDataSet.TagRow row);

        /// <summary>
        /// Edit the Asset Management properties for a specified drawing using the Asset Management client
        /// if a NameID was automatically generated that is.
        /// </summary>
        /// <param name="row">The data set row to edit.</param>
        /// <param name="caller">The parent window.</param>
        void EditObject(AutoCadTagSynchronizerDataSet.TagRow row, IWin32Window caller);
        /// <summary>Determines whether the specified row is applicable for editing the Asset Management object. </summary>
        /// <param name="row">The row.</param>
        /// <returns>
        /// 	True if the row is applicable for editing the Asset Management object.
        /// </returns>
        bool IsRowApplicableForEditObject(AutoCadTagSynchronizerDataSet.TagRow row);

        /// <summary>Gets or sets a value indicating whether to create text tags. </summary>
        /// <value>True if text tags should be created.</value>
        bool TextTags { get; set; }

        /// <summary>
        /// If we match on Type, the Type of the display or design item must match for the item to be considered linked.
        /// </summary>
        /// <value>True if [match type].</value>
        bool IncludeTagTypeInComparison { get; set; }

        /// <summary>Updates the Asset Management Hotspots. </summary>
        /// <param name="hostWindow">The host window.</param>
        void UpdateHotspots(IWin32Window hostWindow);
    }
}
