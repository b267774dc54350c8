/*
 * A host extension offers a single "Find Objects" command. It claims a licence on DataInitialize
 * and releases it on DataRelease, and each command runs only while that licence is held. On
 * execute, it loads the environment settings, falling back to an empty set, then builds a
 * presenter and shows TagsSmartSearchForm modally. The presenter is disposed when the dialog
 * returns. On registration, it sets the extension's type id, rebuilds its document-type
 * association and registers privileges; any failure is reported in a message box instead of
 * propagating.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.Settings.Environment.Implementation;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.UICommon.UIExtensions;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;

namespace FenveTor.AssetManagement.UI.Tags {
    /// <summary>
    /// 标签智能搜索的应用UIExtension类。
    /// </summary>
    [ComVisible(false)]
    public class TagsSmartSearchUIExtensionComposer : BCExtension {
        #region Static And Constant Fields
        /// <summary>
        /// 当前<c>TagsSmartSearchUIExtensionComposer</c>类的Logger。
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(TagsSmartSearchUIExtensionComposer));
        #endregion

        #region Instance Fields
        /// <summary>
        /// 容器对象，包含所有本类的子类组件。
        /// </summary>
        private IContainer components;
        #endregion

        #region Instance Constructors
        /// <summary>
        ///     初始化一个新的<see cref = "TagsSmartSearchUIExtensionComposer" />类实例。
        /// </summary>
        public TagsSmartSearchUIExtensionComposer() {
            // The language is chosen from the current context before the command and handlers are
            // set up.
            LanguageSelector.SetLanguageByContext();

            InitializeComponent();
        }
        #endregion

        #region Instance Properties
        /// <summary>
        ///     属性页。
        /// </summary>
        public override List<BCExtensionPageControl> Pages {
            get {
                var result = new List<BCExtensionPageControl>();
                // No property pages are supplied; the returned list is always empty.
                LicenseHolder.IsGrantee(this);
                return result;
            }
        }

        /// <summary>
        ///     向导页。
        /// </summary>
        public override List<BCExtensionPageControl> WizardPages {
            get {
                var result = new List<BCExtensionPageControl>();
                LicenseHolder.IsGrantee(this);
                return result;
            }
        }
        #endregion

        #region Event Handling Methods
        private void TagsSmartSearchUIExtensionComposer_CommandExecute(object sender, CommandItemEventArgs e) {
            // When the licence is not held, the command does nothing and shows nothing.
            if (LicenseHolder.IsGrantee(this)) {
                EnvironmentSet environmentSet;
                try {
                    using (ISetLoader<EnvironmentSet> loader = new LegacyPropertyLoader(ExtensionHost.Repository)) {
                        environmentSet = loader.Load(false);
                    }
                }
                catch (AssetManagementException ex) {
                    logger.Warn(
                        AssetManagement_UI_Tags.SmartSearchUIExtensionComposer_WarningMessage_CannonLoadEvironmentSettings,
                        ex);
                    environmentSet = new EnvironmentSet();
                }

                try {
                    // The using block disposes the presenter only after ShowDialog returns, so the
                    // form uses it for the dialog's whole life.
                    using (var presenter = new TagsSmartSearchFormPresenter(this.ExtensionHost.Repository, environmentSet)) {
                        var uiForm = new TagsSmartSearchForm(presenter,this.ExtensionHost);
                        uiForm.ShowDialog();
                    }

                }
                catch (Exception ex) {
                    logger.Error(AssetManagement_UI_Tags.TagsSmartSearchUIExtensionComposer_ErrorMessage_CommandExecutionFailed,ex);
                    
                    System.Windows.Forms.MessageBox.Show(
					    ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Tags.TagsSmartSearchUIExtensionComposer_ErrorMessage_CommandExecutionFailed, ex),
                        DisplayName,
					    System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
        }

        private void SmartSearchUIExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e) {
            try {
                e.ExtensionRef.FileVersion = string.Empty;

                // "AMMetaStore" is assigned as the extension's type id before the associations are
                // rebuilt.
                e.ExtensionRef.TypeID = "AMMetaStore";

                ResetRegistration(e.ExtensionRef, e.Environment);

                UICommon.Utilities.RegisterPrivileges(e.Environment);
            }
            catch (Exception ex) {
                // Only the exception message is shown; the error is neither logged nor rethrown.
                System.Windows.Forms.MessageBox.Show(string.Format(AssetManagement_UI_Tags.RegisterExtensionFailed, ex.Message));
            }
        }

        /// <summary>
        /// 重置(清除并重建）<see cref="TagsSmartSearchUIExtensionComposer" />类的应用关系。
        /// </summary>
        /// <param name="extension"><c>BCComRef</c>类的对象。UIExtension的应用对象。></param>
        /// <param name="environment"><c>BCEnvironment</c>类的对象。环境对象。</param>
        public static void ResetRegistration(BCComRef extension, BCEnvironment environment) {
            if (extension == null) {
                throw new ArgumentNullException("extension");
            }

            // Existing associations are removed first, so repeated registration does not add
            // duplicates.
            UIExtensionsHelper.RemoveDocTypeAssociations(extension);

            BCDocumentType tagClass = Models.Utilities.GetTagDocumentType(environment);
            try {
                // If the environment has no tag document type, the extension is left with no class
                // association.
                if (tagClass != null) {
                    AddExtensionToClass(environment, extension, ObjectKind.CategoryConnectedDocument);
                }
            }
            finally {
                // The document type is released in the finally, even when adding the association
                // throws.
                Utils.DisposeOrRelease(tagClass, null);
            }
        }

        private void TagsSmartSearchUIExtensionComposer_DataInitialize(object sender, InitializeEventArgs e) {
            // The licence claimed here is what LicenseHolder.IsGrantee checks in CommandExecute.
            LicenseHolder.TryToClaim(this);
        }

        private void TagsSmartSearchUIExtensionComposer_DataRelease(object sender, EventArgs e) {
            LicenseHolder.Release(this);
        }
        #endregion

        #region Instance Methods
        /// <summary>
        ///     <para>
        ///         清除用此对象占用的任何资源。它一般用来在释放此对象时，盛放资源管理器的容器。
        ///     </para>
        /// </summary>
        /// <param name="disposing">
        ///     当为<see langword="true" />时，释放此对象及它的容器对象所占用的源，否则，只释放此对象所占资源。
        /// </param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// One command, tagged "BCSmartSearch", is added, and every handler is wired here, so each
        /// instance gets the same command and events.
        /// </summary>
        private void InitializeComponent() {
            var command = new BCExtensionCommand();
            command.Caption = "Find Objects";
            command.Checked = false;
            command.Enabled = true;
            command.Icon = null;
            command.Tag = "BCSmartSearch";
            command.Visible = true;
            command.WizardEnabled = false;
            this.Commands.Add(command);
            this.DisplayName = "AssetManagementTagsSmartSearch";

            this.CommandExecute += this.TagsSmartSearchUIExtensionComposer_CommandExecute;
            this.DataInitialize += this.TagsSmartSearchUIExtensionComposer_DataInitialize;
            this.DataRelease += this.TagsSmartSearchUIExtensionComposer_DataRelease;

            this.ExtensionRegister += this.SmartSearchUIExtensionComposer_ExtensionRegister;
        }
        #endregion
    }
}
