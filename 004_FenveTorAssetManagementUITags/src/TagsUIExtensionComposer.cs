using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.UICommon.UIExtensions;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UI.Tags
{
    #region TagsUIExtensionComposer

    /// <summary>
    /// UIExtension composer <see cref="TagsUIExtensionComposer" />
    /// </summary>
    /// <desc>
    /// Extension pages and wizard pages creator. They are added to the <c>TabCollection</c> that
    /// will be given to Client Environment.
    /// </desc>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class TagsUIExtensionComposer : BCExtension
    {
        /// <summary>
        /// The logger
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(TagsUIExtensionComposer));

        #region Construction & Destruction
        /// <summary>
        /// Initializes a new instance of the <see cref="TagsUIExtensionComposer"/> class.
        /// </summary>
        public TagsUIExtensionComposer() : base()
        {
            // The language is selected before the designer code runs and before any handler reads
            // the localized resource strings.
            LanguageSelector.SetLanguageByContext();
            InitializeComponent();
        }

        #endregion

        #region Properties
        /// <summary>
        /// Gets an array of the extension page controls.
        /// </summary>
        /// <value>The extension pages.</value>
        public override List<BCExtensionPageControl> Pages
        {
            get
            {
                var controls = new List<BCExtensionPageControl>();
                // Without a licence grant the host receives an empty list and no page is shown.
                if (LicenseHolder.IsGrantee(this))
                {
                    try
                    {
                        var env = this.ExtensionHost.Repository.Environment;
                        var settings = Models.Utilities.GetEnvironmentSettings(env);

                        // The tag types are fetched only to check that they exist and are disposed
                        // right away. The using block still disposes them when the exception is
                        // thrown inside it.
                        using (var tagDocType = Models.Utilities.GetTagDocumentType(settings, env))
                        {
                            if (tagDocType == null)
                            {
                                throw new AssetManagementException(AssetManagement_UI_Tags.TagsUIExtensionComposer_ErrorMessage_TagDocumentTypeIsNotDefinedOrNotExisting);
                            }
                        }

                        using (var tagRefType = Models.Utilities.GetTagReferenceType(settings, env))
                        {
                            if (tagRefType == null)
                            {
                                throw new AssetManagementException(AssetManagement_UI_Tags.TagsUIExtensionComposer_ErrorMessage_Document2TagRefrenceTypeIsNotDefinedOrNotExisting);
                            }
                        }

                        controls.Add(new TagsForm());
                    }
                    catch (Exception ex)
                    {
                        logger.Error(AssetManagement_UI_Tags.TagsUIExtensionComposer_ErrorMessage_ExtensionPagesCreationFailed, ex);
                        MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.TagsUIExtensionComposer_ErrorMessage_ExtensionPagesCreationFailed, ex), this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                return controls;
            }
        }

        /// <summary>
        /// Gets an array of the wizard controls.
        /// </summary>
        /// <value>The wizard pages.</value>
        public override List<BCExtensionPageControl> WizardPages
        {
            get
            {
                // No wizard pages are ever supplied; the list is always returned empty.
                List<BCExtensionPageControl> controls = new List<BCExtensionPageControl>();
                LicenseHolder.IsGrantee(this);
                return controls;
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Handles the ExtensionRegister event of the TagsUIExtensionComposer control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ExtensionRegisterEventArgs"/> instance containing the event data.</param>
        private void ICTagsUIExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
        {
            try
            {
                e.ExtensionRef.FileVersion = string.Empty;
                e.ExtensionRef.TypeID = "AMDocument";

                // The associations are reset before privileges are registered, so a failure here
                // skips privilege registration. Errors are logged and shown but not rethrown, so
                // the host's registration call still returns normally.
                ResetRegistration(e.ExtensionRef, e.Environment);
                UICommon.Utilities.RegisterPrivileges(e.Environment);
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags.RegisterExtensionFailed, ex);
                MessageBox.Show(string.Format(AssetManagement_UI_Tags.RegisterExtensionFailed, ex.Message));
            }
        }

        /// <summary>
        /// Resets the registration.
        /// </summary>
        /// <param name="extension">The extension.</param>
        /// <param name="environment">The environment.</param>
        /// <exception cref="System.ArgumentNullException">extension</exception>
        public static void ResetRegistration(BCComRef extension, BCEnvironment environment)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            // Existing document type associations are removed first, so re-registering starts from
            // a clean set. If either tag type is missing, the extension ends up attached to
            // nothing.
            UIExtensionsHelper.RemoveDocTypeAssociations(extension);
            var settings = Models.Utilities.GetEnvironmentSettings(environment);

            using (var tagDocType = Models.Utilities.GetTagDocumentType(settings, environment))
            {
                if (tagDocType != null)
                {
                    using (var tagRefType = Models.Utilities.GetTagReferenceType(settings, environment))
                    {
                        if (tagRefType != null)
                        {
                            // A configured placeholder type name moves the extension onto folders
                            // and the placeholder document type. If the name is set but that type
                            // cannot be found, the extension is attached nowhere and does not fall
                            // back to the tag document type.
                            if (!string.IsNullOrEmpty(Models.Utilities.GetRefPlaceholderDocumentTypeName(settings)))
                            {
                                using (var refPlaceholderDocType = Models.Utilities.GetRefPlaceholderDocumentType(settings, environment))
                                {
                                    if (refPlaceholderDocType != null)
                                    {
                                        BCExtension.AddExtensionToClass(environment, extension, ObjectKind.Folder); 
                                        UIExtensionsHelper.AddToFolderTypes(extension, null, environment);
                                        BCExtension.AddExtensionToDocumentType(environment, extension, refPlaceholderDocType);
                                    }
                                }
                            }
                            else
                            {
                                // Without a placeholder type name, the extension is attached only
                                // to the tag document type.
                                BCExtension.AddExtensionToClass(environment, extension, ObjectKind.Document);
                                UIExtensionsHelper.AddToDocTypes(extension, new string[] { tagDocType.ID }, environment);
                            }
                        }
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Handles the DataInitialize event of the TagsUIExtensionComposer control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs" /> instance containing the event data.</param>
        private void TagsUIExtensionComposer_DataInitialize(object sender, InitializeEventArgs e)
        {
            // The licence is claimed when data is initialised and released in the DataRelease
            // handler, so each claim has a matching release.
            LicenseHolder.TryToClaim(this);
        }

        /// <summary>
        /// Handles the DataRelease event of the TagsUIExtensionComposer control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void TagsUIExtensionComposer_DataRelease(object sender, EventArgs e)
        {
            LicenseHolder.Release(this);
        }

        #region Component Designer generated code

        /// <summary>
        /// The designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Region

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            // 
            // TagsUIExtensionComposer
            // 
            this.DisplayName = "AssetManagementTags";
            this.DataInitialize += new EventHandler<InitializeEventArgs>(this.TagsUIExtensionComposer_DataInitialize);
            this.DataRelease += new EventHandler(this.TagsUIExtensionComposer_DataRelease);
            this.ExtensionRegister += ICTagsUIExtensionComposer_ExtensionRegister;
        }
        #endregion

        #endregion

    }
    #endregion
}
