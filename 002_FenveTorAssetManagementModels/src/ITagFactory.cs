using System.Collections.Generic;
using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Creates new Asset Management tags from the specified information.
    /// </summary>
    public interface ITagFactory
    {
        /// <summary>Gets the document id of the base drawing. </summary>
        /// <value>The base document id.</value>
        string BaseDocumentId { get; }

        /// <summary>Creates the tags for the specified tag information. </summary>
        /// <param name="tagsInfo">The tags info.</param>
        /// <param name="exceptions">An output parameter for encountered exceptions.</param>
        /// <returns>The tags created</returns>
        IEnumerable<BCDocument> CreateTags(IEnumerable<TagInfo> tagsInfo, out IEnumerable<AssetManagementException> exceptions);

        /// <summary>
        /// Creates a physical TAG document along with the document's fields.
        /// </summary>
        /// <param name="tagInfo">The tag information.</param>
        /// <param name="exception">An out parameter for any exceptions encountered.</param>
        /// <returns>The created tag or null if an error occurred.</returns>
        BCDocument CreateTag(TagInfo tagInfo, out AssetManagementException exception);
        #region NonCommon

        /// <summary>
        /// Sets the folder ID for tag doc archiving
        /// </summary>
        /// <param name="szFolderID">new folder id</param>
        void SetFolderID(string szFolderID);

        /// <summary>
        /// Gets the current folder
        /// </summary>
        string GetFolderID();

        /// <summary>
        /// Gets the doc name number to base off
        /// </summary>
        /// <returns>The next available doc number</returns>
        int GetCurrentDocNumber();

        /// <summary>
        /// Sets the doc number to base off
        /// </summary>
        /// <param name="iNumber">Starting doc number</param>
        void SetStartDocNumber(int iNumber);
        #endregion
    }
}
