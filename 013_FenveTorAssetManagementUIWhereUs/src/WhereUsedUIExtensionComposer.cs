/*
 * Builds the extension's pages and handles its registration with a repository. InitializeComponent
 * wires DataInitialize and DataRelease to claim and release a license. Pages and WizardPages
 * return content only while that license is held. Pages adds a WhereUsedForm only after the tag
 * document type and the tag reference type both resolve from the environment settings.
 * Registration first clears the document type associations. It then attaches the extension to the
 * cabinet class and folder types when the UseMainTag script is true, and to the tag document type
 * when both tag types exist.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.Common;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.UICommon.UIExtensions;
namespace FenveTor.AssetManagement.UI.WhereUsed
{
    [ComVisible(false)]
    public partial class WhereUsedUIExtensionComposer : BCExtension
    {
        /// <summary>
        /// One static logger is shared by every instance; it records page-creation and registration
        /// failures.
        /// </summary>
        static readonly ILog logger = LogManager.GetLogger(typeof(WhereUsedUIExtensionComposer));

        #region constructor
        public WhereUsedUIExtensionComposer()
        {
            // The UI language is chosen from context before InitializeComponent runs.
            UICommon.LanguageSelector.SetLanguageByContext();
            InitializeComponent();
        }
        #endregion

        #region implementation of abstract methods
        /// <summary>
        /// Host of extension pages for asset management folders
        /// </summary>
        public override List<BCExtensionPageControl> Pages
        {
            get
            {
                var pages = new List<BCExtensionPageControl>();

                // Without the license the property returns an empty list, with no environment
                // lookups and no error message.
                if (UICommon.LicenseHolder.IsGrantee(this))
                {
                    try
                    {
                        var environment = ExtensionHost.Repository.Environment;
                        EnvironmentSet environmentSettings = Models.Utilities.GetEnvironmentSettings(environment);
                        // The empty branches mean each type is only checked for existence and then
                        // disposed. A missing type throws into the catch below.
                        using (var tagDocType = Models.Utilities.GetTagDocumentType(environmentSettings, environment))
                            if (tagDocType != null)
                            {
                            }
                            else
                                throw new AssetManagementException(AssetManagement_UI_WhereUsed.WhereUsedUIExtensionComposer_ErrorMessage_TagDocumentTypeIsNotDefinedOrNotExisting);

                        using (var referenceDocType = Models.Utilities.GetTagReferenceType(environmentSettings, environment))
                            if (referenceDocType != null)
                            {
                            }
                            else
                                throw new AssetManagementException(AssetManagement_UI_WhereUsed.WhereUsedUIExtensionComposer_ErrorMessage_Document2TagRefrenceTypeIsNotDefinedOrNotExisting);
                        // The form is added last, so any failed check leaves the list empty.
                        pages.Add(new WhereUsedForm());
                    }
                    catch (Exception ex)
                    {
                        // Failures are logged and shown to the user but not rethrown. The caller
                        // still gets a list, empty in that case.
                        logger.Error(AssetManagement_UI_WhereUsed.WhereUsedUIExtensionComposer_ErrorMessage_ExtensionPagesCreationFailed, ex);
                        MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_WhereUsed.WhereUsedUIExtensionComposer_ErrorMessage_ExtensionPagesCreationFailed, ex), DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                return pages;
            }
        }

        /// <summary>
        /// Returns an empty list whether or not the license is held, since the licensed branch adds
        /// nothing.
        /// </summary>
        public override List<BCExtensionPageControl> WizardPages
        {
            get
            {
                var pages = new List<BCExtensionPageControl>();

                if (UICommon.LicenseHolder.IsGrantee(this))
                {

                }
                return pages;
            }
        }


        private void UIExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
        {
            try
            {
                // The reference's file version is cleared and its type ID set to "AMDocument"
                // before the associations are rebuilt.
                e.ExtensionRef.FileVersion = string.Empty;
                e.ExtensionRef.TypeID = "AMDocument";
                ResetRegistration(e.ExtensionRef, e.Environment);
                UICommon.Utilities.RegisterPrivileges(e.Environment);
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_WhereUsed.RegisterExtensionFailed, ex);
                // Registration errors are only logged and reported in a message box; the event
                // handler does not rethrow them.
                MessageBox.Show(String.Format(AssetManagement_UI_WhereUsed.RegisterExtensionFailed, ex.Message));
            }
        }

        public static void ResetRegistration(BCComRef extension, BCEnvironment environment)
        {
            if (extension == null)
                throw new ArgumentNullException("extension");

            // Existing document type associations are removed first, so each call rebuilds them
            // from what the environment holds now.
            UIExtensionsHelper.RemoveDocTypeAssociations(extension);

            using (BCServiceProvider provider = new BCServiceProvider(extension.Repository))
            using (BCSMetadata metadata = new BCSMetadata(provider))
            {
                try
                {
                    // A null result skips the cabinet and folder registration. A result that is
                    // not a bool fails the cast and lands in the catch.
                    var useMainTag = metadata.EvaluateScriptExpression(Names.Scripts.UseMainTag);
                    if (useMainTag != null && (bool)useMainTag)
                    {
                        AddExtensionToClass(environment, extension, ObjectKind.FScabinet);
                        UIExtensionsHelper.AddToFolderTypes(extension, null, environment);
                    }
                }
                catch (Exception ex)
                {
                    // Only the message of the caught exception is kept in the new
                    // AssetManagementException.
                    throw new AssetManagementException(ex.Message);
                }
            }


            EnvironmentSet environSettings = Models.Utilities.GetEnvironmentSettings(environment);
            // The document type association is added only when both the tag document type and the
            // tag reference type resolve. If either is missing it is skipped silently, unlike
            // Pages, which throws.
            using (BCDocumentType documenttypeTag = Models.Utilities.GetTagDocumentType(environSettings, environment))
                if (documenttypeTag != null)
                    using (BCDocRefType referencTypeTag = Models.Utilities.GetTagReferenceType(environSettings, environment))
                        if (referencTypeTag != null)
                            AddExtensionToDocumentType(environment, extension, documenttypeTag);
        }

        private void WhereUsedUIExtensionComposer_DataInitialize(object sender, InitializeEventArgs e)
        {
            // The claim here is paired with the Release in DataRelease; IsGrantee in the page
            // properties checks the result.
            UICommon.LicenseHolder.TryToClaim(this);
        }

        private void WhereUsedUIExtensionComposer_DataRelease(object sender, EventArgs e)
        {
            UICommon.LicenseHolder.Release(this);
        }
        #endregion

    }
}
