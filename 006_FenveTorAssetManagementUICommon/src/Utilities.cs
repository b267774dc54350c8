/*
 * Static helpers for the asset management UI. They cover grid-based navigation and property
 * editing, column sizing, ensuring property definitions and privileges exist in the vault
 * environment, moving an environment property to and from named metadata properties, and claiming
 * a client license. The grid helpers share GetSelectedObjectId, which reads the object id column
 * of the first selected row. Failures are logged through one shared log4net logger. Depending on
 * the method, the failure is then shown in a message box, rethrown as-is, or wrapped in
 * AssetManagementException.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using log4net;

using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;

using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;

namespace FenveTor.AssetManagement.UICommon
{
    /// <summary>
    /// Utilities for UI 
    /// </summary>
    public static class Utilities
    {
        /// <summary>
        /// One logger is shared by every helper in this class.
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(Utilities));

        /// <summary>
        /// Suspend UI
        /// </summary>
        /// <param name="control">Control</param>
        /// <param name="disableControls">DisableControls flag(True - disable controls)</param>
        public static void SuspendUI(Control control, bool disableControls)
        {
            // Passing true shows the wait cursor and disables the control, and false restores
            // both, so callers bracket long work with a true call and a false call.
            if (disableControls)
            {
                Cursor.Current = Cursors.WaitCursor;
                control.Enabled = false;
            }
            else
            {
                Cursor.Current = Cursors.Default;
                control.Enabled = true;
            }
        }

        /// <summary>
        /// GoTo Selected object
        /// </summary>
        /// <param name="extensionHost">Extension host</param>
        /// <param name="view">View</param>
        public static void GoToSelectedObject(IBCExtensionHost extensionHost, DataGridView view)
        {
            // Argument checks sit outside the try, so null arguments throw to the caller instead
            // of being shown in a message box.
            if (extensionHost == null)
                throw new ArgumentNullException("extensionHost");

            if (view == null)
                throw new ArgumentNullException("view");

            try
            {
                // Null comes back when the grid has no rows, no selection or no object id column,
                // and that case shows a warning instead of navigating.
                string objId = GetSelectedObjectId(view);
                if (!string.IsNullOrEmpty(objId))
                {
                    // Navigation failures are caught below and reported to the user rather than
                    // thrown.
                    extensionHost.ScriptObjects.Client.Goto(objId);
                }
                else
                {
                    MessageBox.Show(AssetManagement_UI_Common.NoSelection, AssetManagement_UI_Common.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                // The exception message is formatted into the localized UnableTOGO text with the
                // current culture, then logged with the exception and shown.
                string message = string.Format(CultureInfo.CurrentCulture, AssetManagement_UI_Common.UnableTOGO, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, "GoTo", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Go to document
        /// </summary>
        /// <param name="extensionHost">Extension host</param>
        /// <param name="documentId">Document id</param>
        public static void GoToDocument(IBCExtensionHost extensionHost, string documentId)
        {
            if (extensionHost == null)
                throw new ArgumentNullException("extensionHost");

            // A null or empty id throws ArgumentException before navigation is attempted.
            if (string.IsNullOrEmpty(documentId))
                throw new System.ArgumentException("documentId");

            try
            {
                // Errors from Goto are logged and shown, not rethrown.
                extensionHost.ScriptObjects.Client.Goto(documentId);
            }
            catch (Exception ex)
            {
                string message = string.Format(CultureInfo.CurrentCulture, AssetManagement_UI_Common.UnableTOGO, ex.Message);
                logger.Error(message, ex);
                MessageBox.Show(message, "GoTo", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Show selected document properties editor
        /// </summary>
        /// <param name="repository">Repository</param>
        /// <param name="services">Services</param>
        /// <param name="view">View</param>
        /// <param name="readonlyMode">Read only flag(True - read only)</param>
        /// <param name="caller">Window handler</param>
        public static void ShowSelectedDocumentPropertiesEditor(BCRepository repository, BCServiceProvider services, 
            DataGridView view, bool readonlyMode, IWin32Window caller)
        {
            if (repository == null)
                throw new ArgumentNullException("repository");

            if (services == null)
                throw new ArgumentNullException("services");

            if (view == null)
                throw new ArgumentNullException("view");

            try
            {
                // With nothing selected, the ArgumentOutOfRangeException is caught below, logged
                // and rethrown to the caller.
                string documentId = GetSelectedObjectId(view);
                if (string.IsNullOrEmpty(documentId))
                {                   
                    throw new ArgumentOutOfRangeException("documentId");
                }

                // The repository object is disposed once the dialog has closed.
                using (BCFSObject o = repository.GetFSObject(documentId))
                {
                    // A selected object that is not a `BCDocument`, or a null result, fails the
                    // cast and raises AssetManagementException with the id in the message.
                    BCDocument doc = o as BCDocument;
                    if (doc == null)
                    {
                        throw new AssetManagementException(string.Format(CultureInfo.CurrentCulture, AssetManagement_UI_Common.Utilities_ShowSelectedDocumentPropertiesEditor_ErrorMsg_DocumentIsNotFoundInTheRepository, documentId));
                    }

                    using (BCPropertiesDialog dialog = new BCPropertiesDialog(doc, services))
                    {
                        // Read-only mode maps to ReadOnly; otherwise the dialog is opened with
                        // ModeSheetParent.
                        dialog.Options = readonlyMode ? CommonDialogFlags.ReadOnly : CommonDialogFlags.ModeSheetParent;
                        // The dialog is modal and owned by the caller window.
                        dialog.ShowDialog(caller);
                    }
                }
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Common.Utilities_ShowSelectedDocumentPropertiesEditor_ErrorMsg_DocumentEditFailed, ex);
                // A bare throw rethrows the logged exception with its original stack trace.
                throw;
            }
        }
        
        /// <summary>
        /// Get selected object id
        /// </summary>
        /// <param name="view">View</param>
        /// <returns>Selected object id</returns>
        public static string GetSelectedObjectId(DataGridView view)
        {
            // An empty grid returns null before any selection or column lookup.
            if (view.Rows.Count == 0)
                return null;

            DataGridViewSelectedRowCollection selectedRows = view.SelectedRows;
            if (selectedRows.Count == 0)
                return null;
            
            // The id column is found by its display name from Names; without such a column, no id
            // can be read and null is returned.
            DataGridViewColumn idColumn = view.Columns[Names.Propeties.ObjectId.displayName];
            if (idColumn == null)
                return null;

            // Only the first entry of SelectedRows is used; a non-string cell value yields null
            // through the `as` cast.
            return selectedRows[0].Cells[idColumn.Index].Value as string;
        }

        /// <summary>
        /// Set columns width
        /// </summary>
        /// <param name="gridView">GridView</param>
        /// <param name="columnsCount">Columns count</param>
        /// <param name="rowHeaderWidth">Row header width</param>
        public static void SetColumnsWidth(DataGridView gridView, int columnsCount, int rowHeaderWidth)
        {
            // Integer division spreads the width that remains after the row header and 2 pixels: a
            // width of 500, a header of 40 and 5 columns gives (500-40-2)/5 = 91. A columnsCount
            // of 0 throws DivideByZeroException, and the result is applied to every column
            // whatever the count.
            int columnWidth = (gridView.Width - rowHeaderWidth - 2) / columnsCount;
            foreach (DataGridViewColumn column in gridView.Columns.OfType<DataGridViewColumn>())
            {
                column.Width = columnWidth;
            }
        }

        /// <summary>
        /// Check and create property def existing
        /// </summary>
        /// <param name="environment">Environment</param>
        /// <param name="propertySetName">Property set name</param>
        /// <param name="propertyName">Property name</param>
        public static void CheckAndCreatePropertyDefExisting(BCEnvironment environment, string propertySetName, string propertyName)
        {
            BCPropertySet propSet = null;
            // The collection is disposed right away; only the property set taken out of it is
            // kept.
            using (BCCollection<BCPropertySet> propertySets = environment.PropertySets)
            {
                if (propertySets.IndexOf(propertySetName) >= 0)
                {
                    propSet = propertySets[propertySetName];
                }
            }
            // A missing set is created, and a null result from NewPropertySet is turned into
            // AssetManagementException naming the set.
            if (propSet == null)
            {
                propSet = environment.NewPropertySet(propertySetName);

                if (propSet == null)
                {
                    throw new AssetManagementException(string.Format(AssetManagement_UI_Common.Utilities_CheckAndCreatePropertyDefExisting_ErrMsg_CannotCreatePropertySet, propertySetName));
                }
            }
            // The set is disposed whether it was found or just created.
            using (propSet)
            {
                BCPropertyDef propDef = null;
                try
                {
                    using (BCCollection<BCPropertyDef> propDefs = propSet.PropertyDefs)
                    {
                        if (propDefs.IndexOf(propertyName) >= 0)
                        {
                            propDef = propDefs[propertyName];
                        }
                    }

                    // A missing definition is created as an object-level text property.
                    if (propDef == null)
                    {
                        propDef = propSet.NewPropertyDef(propertyName, PropertyEffectivityKind.ObjectProperty, PropertyValueKind.Text);

                        if (propDef == null)
                        {
                            throw new AssetManagementException(string.Format(AssetManagement_UI_Common.Utilities_CheckAndCreatePropertyDefExisting_ErrorMsg_CannotCreatePropertyDef, propertyName));
                        }
                    }
                }
                finally
                {
                    // The definition is disposed whether found or created, because the method only
                    // ensures it exists.
                    if (propDef != null)
                    {
                        propDef.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Check propertyDef existing
        /// </summary>
        /// <param name="environment">Environment</param>
        /// <param name="propertySetName">Property set name</param>
        /// <param name="propertyName">Property name</param>
        /// <returns>True - in the environment</returns>
        public static bool IsPropertyDefExisting(BCEnvironment environment, string propertySetName, string propertyName)
        {
            // The result is true only when both the property set and the definition inside it
            // exist.
            BCPropertySet propSet = null;
            using (BCCollection<BCPropertySet> propertySets = environment.PropertySets)
            {
                if (propertySets.IndexOf(propertySetName) >= 0)
                {
                    propSet = propertySets[propertySetName];
                }
            }
            if (propSet != null)
            {
                // The early return inside the using blocks still disposes the definitions
                // collection and the set.
                using (propSet)
                {
                    using (BCCollection<BCPropertyDef> propDefs = propSet.PropertyDefs)
                    {
                        if (propDefs.IndexOf(propertyName) >= 0)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

    	#region Vault Environment Property

        /// <summary>
        /// Get named property name
        /// </summary>
        /// <param name="propertySetName">PropertySet name</param>
        /// <param name="propertyName">Property name</param>
        /// <returns>Named property name</returns>
        private static string NamedPropertyName(string propertySetName, string propertyName)
        {
            // This gives the metadata key, for example "Set" and "Prop" become "Set_Prop".
            return propertySetName + "_" + propertyName;
        }

        /// <summary>
        /// Get full property name
        /// </summary>
        /// <param name="propertySetName">PropertySet name</param>
        /// <param name="propertyName">Property name</param>
        /// <returns>Full property name</returns>
        private static string FullPropertyName(string propertySetName, string propertyName)
        {
            // This gives the environment property path, for example "Set" and "Prop" become
            // "Set.Prop".
            return propertySetName + "." + propertyName;
        }

        /// <summary>
        /// Try to save extended property from metadata
        /// </summary>
        /// <param name="host">Extension host</param>
        /// <param name="propertySetName">PropertySet name</param>
        /// <param name="propertyName">Property name</param>
        public static void TryRestoreVaultEnvironmentPropertyFromMetadata(IBCExtensionHost host, string propertySetName, string propertyName)
        {
            try
            {
                // The script objects are disposed once the value has been read.
                using (BCSMetadata md = host.ScriptObjects)
                {
                    object val = md.NamedProperties[NamedPropertyName(propertySetName, propertyName)];
                    // A null named property means nothing was saved, so nothing is restored;
                    // otherwise the definition is ensured first, so SavePropertyValue has a
                    // target.
                    if (val != null)
                    {
                        CheckAndCreatePropertyDefExisting(host.Repository.Environment, propertySetName, propertyName);
                        host.Repository.SavePropertyValue(host.Repository.Environment, FullPropertyName(propertySetName, propertyName), val);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure is logged and rethrown wrapped in AssetManagementException, keeping
                // the original as the inner exception.
                logger.Error(AssetManagement_UI_Common.Utilities_ErrMsg_TryRestoreVaultEnvironmentPropertyFromMetadataFailed, ex);
                throw new AssetManagementException(AssetManagement_UI_Common.Utilities_ErrMsg_TryRestoreVaultEnvironmentPropertyFromMetadataFailed, ex);
            }
        }

        /// <summary>
        /// Save extended property to metadata
        /// </summary>
        /// <param name="host">Extension host</param>
        /// <param name="propertySetName">PropertySet name</param>
        /// <param name="propertyName">Property name</param>
        public static void SaveVaultEnvironmentPropertyToMetadata(IBCExtensionHost host, string propertySetName, string propertyName)
        {
            try
            {
                // When the definition does not exist, nothing is read and the metadata is left
                // unchanged.
                if (IsPropertyDefExisting(host.Repository.Environment, propertySetName, propertyName))
                {
                    object val = host.Repository.LoadPropertyValue(host.Repository.Environment, FullPropertyName(propertySetName, propertyName), PropertyDefFlags.Indexable);
                    using (BCSMetadata md = host.ScriptObjects)
                    {
                        // DBNull is stored as null, so an unset environment value becomes a null
                        // named property, which the restore method then skips.
                        md.NamedProperties[NamedPropertyName(propertySetName, propertyName)] = val is DBNull ? null : val;
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and wrapped in AssetManagementException with the original as
                // the inner exception.
                logger.Error(AssetManagement_UI_Common.Utilities_SaveVaultEnvironmentPropertyToMetadata_ErrMsg_SaveVaultEnvironmentPropertyToMetadataFailed, ex);
                throw new AssetManagementException(AssetManagement_UI_Common.Utilities_SaveVaultEnvironmentPropertyToMetadata_ErrMsg_SaveVaultEnvironmentPropertyToMetadataFailed, ex);
            }

        }
        #endregion

        /// <summary>
        /// Register services privileges
        /// </summary>
        /// <param name="environment">BC environment</param>
        public static void RegisterPrivileges(BCEnvironment environment)
        {
            // The first two privileges are registered without role assignment; each call reports
            // whether that privilege was newly created.
            bool isControlTagReferencesPrivilegeNew = Utilities.RegisterPrivilege(environment, Names.Privileges.ControlTagReferences.name, Names.Privileges.ControlTagReferences.displayName, Names.Privileges.AMMCategoryName);
            bool isCreateTagPrivilegeNew = Utilities.RegisterPrivilege(environment, Names.Privileges.CreateTag.name, Names.Privileges.CreateTag.displayName, Names.Privileges.AMMCategoryName);

            // ViewPages is granted to every role when at least one of the first two privileges
            // already existed. That only takes effect if ViewPages itself is new, because
            // RegisterPrivilege changes nothing for an existing name.
            Utilities.RegisterPrivilege(environment, Names.Privileges.ViewPages.name, Names.Privileges.ViewPages.displayName, Names.Privileges.AMMCategoryName,
                    (!isControlTagReferencesPrivilegeNew || !isCreateTagPrivilegeNew));//need to add to all roles when it isn't new            
        }

        /// <summary>
        /// Register privilege
        /// </summary>
        /// <param name="environment">Environment</param>
        /// <param name="name">Privilege name</param>
        /// <param name="displayName">Display name</param>
        /// <param name="categoryName">category name</param>
        /// <param name="addForAllRoles">True - add for all roles</param>
        /// <returns>Ture - new registration</returns>
        public static bool RegisterPrivilege(BCEnvironment environment, string name, string displayName, string categoryName, bool addForAllRoles = false)
        {
            using (var privileges = environment.Privileges)
            {
                // An existing name returns false with no change, and addForAllRoles is ignored in
                // that case.
                if (!privileges.Contains(name))
                {
                    using (var privilege = environment.NewPrivilege(name, displayName))
                    {
                        // The category is set on the new privilege before any role receives it.
                        privilege.Category = categoryName;

                        if (addForAllRoles)
                        {
                            // Every role in UserRoles gets the new privilege added to its
                            // privilege list.
                            foreach (var role in environment.UserRoles)
                            {
                                role.Privileges.Add(privilege);
                            }
                        }                        
                        // True signals a new registration; the using blocks still dispose the
                        // privilege and the collection.
                        return true;
                    }
                }
            }
            return false;
        }

        //Vault license stuff

        /// <summary>
        /// Get p code
        /// </summary>
        /// <returns>Product code</returns>
        private static string GetPCode()
        {
            // The product code is built by XORing each character of this fixed array with 170.
            char[] kCode = new char[] { '?', '?', '?', '?', '?', '?', '?', '?' };
            string transCode = "";
            foreach (char c in kCode)
            {
                transCode += ((char)(c ^ 170)).ToString();
            }
            return transCode;
        }

        /// <summary>
        /// Try to claim license
        /// </summary>
        /// <param name="server">Server</param>
        /// <param name="displayErrorMessageBox">True -Display error message box when fail to claim license</param>
        /// <returns>Client license</returns>
        public static BCLicense TryToClaimLicense(BCServer server, bool displayErrorMessageBox = true)
        {
            if (server == null)
            {
                throw new ArgumentNullException("server");
            }

            BCLicense aLic;
            try
            {
                // The claim sends the product code, an empty string and the Windows user name; any
                // failure leaves the result null.
                aLic = server.LicenseServer.ClaimLicense(GetPCode(), String.Empty, Environment.UserName);
            }
            catch (Exception ex)
            {
                // A failed claim returns null instead of throwing, so callers must check for null.
                aLic = null;
                logger.Error(AssetManagement_UI_Common.Utilities_SaveVaultEnvironmentPropertyToMetadata_ErrMsg_SaveVaultEnvironmentPropertyToMetadataFailed, ex);

                // The error box is shown only when requested; it is on by default.
                if (displayErrorMessageBox)
                {
                    MessageBox.Show(AssetManagement_UI_Common.NoClientLicenseAvailableMessageText,
                                        AssetManagement_UI_Common.NoClientLicenseAvailableMessageCaption,
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Error);
                }
            }
            // The result is the claimed license, or null if claiming failed.
            return aLic;
        }       
    }
}
