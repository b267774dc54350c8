namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    using FenveTor.AssetManagement.Common;
    using FenveTor.AssetManagement.Settings.Environment;
    using FenveTor.AssetManagement.UICommon;
    using FenveTor.AssetManagement.UICommon.UIExtensions;
    using FenveTor.InnoCielo.Meridian.Design;
    using FenveTor.InnoCielo.Meridian.Server;

    using log4net;

    /// <summary>
    /// Composer of the Tags4Tag page: the objects linked to the current tag in both directions. It
    /// claims the licence on data initialize and hands out the page only to a licence holder.
    /// </summary>
    [ComVisible(false)]
    public class Tags4TagUIExtensionComposer : BCExtension
    {
        private static readonly ILog logger = LogManager.GetLogger(typeof(Tags4TagUIExtensionComposer));

        private readonly Tags4TagPresenter presenter;

        public Tags4TagUIExtensionComposer()
        {
            LanguageSelector.SetLanguageByContext();
            this.DisplayName = "AssetManagementTags4Tag";
            // The licence is claimed before the presenter, hooked after it, loads the settings.
            this.DataInitialize += this.Tags4TagUIExtensionComposer_DataInitialize;
            this.DataRelease += this.Tags4TagUIExtensionComposer_DataRelease;
            this.ExtensionRegister += this.Tags4TagUIExtensionComposer_ExtensionRegister;
            this.presenter = new Tags4TagPresenter(this);
        }

        /// <summary>
        /// Empty without the licence; a page that cannot be built is reported and left out.
        /// </summary>
        public override List<BCExtensionPageControl> Pages
        {
            get
            {
                var pages = new List<BCExtensionPageControl>();
                if (!LicenseHolder.IsGrantee(this))
                {
                    logger.Warn(AssetManagement_UI_Tags4Tag.ExtensionComposer_NoClientLicenseAvailable);
                    return pages;
                }

                try
                {
                    pages.Add(new Tags4TagForm(this.presenter.GetDocumentListPagePresenter()));
                }
                catch (Exception ex)
                {
                    logger.Error(AssetManagement_UI_Tags4Tag.Tags4TagUIExtensionComposer_ErrorMessage_ExtensionPagesCreationFailed, ex);
                    MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags4Tag.Tags4TagUIExtensionComposer_ErrorMessage_ExtensionPagesCreationFailed, ex), this.DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                return pages;
            }
        }

        /// <summary>
        /// Failures are logged and shown, not rethrown, so registration carries on.
        /// </summary>
        private void Tags4TagUIExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
        {
            try
            {
                e.ExtensionRef.FileVersion = string.Empty;
                e.ExtensionRef.TypeID = "AMDocument";
                ResetRegistration(e.ExtensionRef, e.Environment);
                UICommon.Utilities.RegisterPrivileges(e.Environment);
            }
            catch (Exception ex)
            {
                logger.Error(AssetManagement_UI_Tags4Tag.RegisterExtensionFailed, ex);
                MessageBox.Show(string.Format(AssetManagement_UI_Tags4Tag.RegisterExtensionFailed, ex.Message));
            }
        }

        /// <summary>
        /// Removes the earlier document type associations, then attaches the page to the tag
        /// document type when the tag and reference types exist and the settings show tag-to-tag
        /// references.
        /// </summary>
        public static void ResetRegistration(BCComRef extension, BCEnvironment environment)
        {
            if (extension == null)
                throw new ArgumentNullException("extension");

            UIExtensionsHelper.RemoveDocTypeAssociations(extension);

            if (!Models.Utilities.IsTag2TagReferencingSupported(environment))
                return;

            EnvironmentSet settings = Models.Utilities.GetEnvironmentSettings(environment);
            using (BCDocumentType tagDocumentType = Models.Utilities.GetTagDocumentType(settings, environment))
                if (tagDocumentType != null)
                    using (BCDocRefType tagReferenceType = Models.Utilities.GetTagReferenceType(settings, environment))
                        if (tagReferenceType != null)
                            AddExtensionToDocumentType(environment, extension, tagDocumentType);
        }

        private void Tags4TagUIExtensionComposer_DataInitialize(object sender, InitializeEventArgs e)
        {
            LicenseHolder.TryToClaim(this);
        }

        private void Tags4TagUIExtensionComposer_DataRelease(object sender, EventArgs e)
        {
            LicenseHolder.Release(this);
        }
    }
}
