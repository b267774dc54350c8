/*
 * Builds the asset-management settings extension. The constructor sets the language by context,
 * wires the host events in InitializeComponent and creates the environment and application-link
 * presenters. When the host raises DataInitialize, two legacy properties are restored from
 * metadata where possible, then both presenters are initialized with the host; DataRelease
 * releases them. ExtensionRegister fills in the extension reference, attaches it to the AMPM class
 * and registers privileges.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.UI.Settings.ApplicationLink;
using FenveTor.AssetManagement.UI.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.AssetManagement.UI.Settings
{
    [ComVisible(false)]
    public class GeneralSettingsUIExtensionComposer : BCExtension
    {
        private static readonly ILog logger = LogManager.GetLogger(typeof(GeneralSettingsUIExtensionComposer));

        private readonly IEnvironmentPresenter environmentSettingsPresenter;
        private readonly FenveTor.AssetManagement.UI.Settings.ApplicationLink.IApplicationLinkPresenter applicationLinkPresenter;
        private IContainer components;

        public GeneralSettingsUIExtensionComposer()
        {
            LanguageSelector.SetLanguageByContext();

            // Only subscribes the handlers; they run later, when the host raises the events, so
            // the presenters created below already exist by then.
            InitializeComponent();

            environmentSettingsPresenter = new EnvironmentPresenter();
            applicationLinkPresenter = new ApplicationLinkPresenter();
        }

        /// <summary>
        /// Provides the list of pages.
        /// </summary>
        public override List<BCExtensionPageControl> Pages
        {
            get
            {
                // Each read builds new page controls, but they share the presenters held in
                // fields, so GeneralSettingsForm and UserInterfaceForm both work on the
                // environment presenter's FormPresenter.
                return new List<BCExtensionPageControl>
                {
                    new GeneralSettingsForm(environmentSettingsPresenter.FormPresenter),
                    new ApplicationLinkForm(applicationLinkPresenter.FormPresenter),
                    new UserInterfaceForm(environmentSettingsPresenter.FormPresenter),
                };
            }
        }

        /// <summary>
        /// Provides the list of wizard pages.
        /// </summary>
        public override List<BCExtensionPageControl> WizardPages
        {
            // The extension has no wizard pages, so an empty list is returned on each read.
            get { return new List<BCExtensionPageControl>(); }
        }

        /// <summary>
        /// Initializes extension configuration
        /// </summary>
        private void SettingsUIExtensionComposer_ExtensionRegister(object sender, ExtensionRegisterEventArgs e)
        {
            try
            {
                // The reference is filled in before AddExtensionToClass uses it, with an empty
                // file version and the type id AMMetaStore.
                e.ExtensionRef.FileVersion = String.Empty;
                e.ExtensionRef.TypeID = @"AMMetaStore";

                AddExtensionToClass(e.Environment, e.ExtensionRef, ObjectKind.AMPM);

                Utilities.RegisterPrivileges(e.Environment);
            }
            catch (Exception ex)
            {
                // The failure is logged and shown in a message box, not rethrown, so the handler
                // returns normally to the host.
                logger.Error(AssetManagement_UI_Settings.ExtensionComposer_ErrMsg_RegisterExtensionFailed, ex);
                MessageBox.Show(string.Format(CultureInfo.CurrentCulture, AssetManagement_UI_Settings.ExtensionComposer_ErrMsg_RegisterExtensionFailed, ex.Message));
            }
        }

        private void GeneralSettingsUIExtensionComposer_DataInitialize(object sender, InitializeEventArgs e)
        {
            // If needed data after parameter updates from 9.5 were not done yet, load these from Generic database.
            Utilities.TryRestoreVaultEnvironmentPropertyFromMetadata(ExtensionHost, Names.Legacy.StoragePropertySetName, Names.Legacy.GeneralSettingsPropertyName);
            // The general settings property and the configuration property are restored the same
            // way, one after the other.
            Utilities.TryRestoreVaultEnvironmentPropertyFromMetadata(ExtensionHost, Names.Legacy.StoragePropertySetName, Names.Legacy.ConfigurationPropertyName);

            // Presenters are initialized after both restore attempts, so they read any values
            // those attempts wrote.
            environmentSettingsPresenter.Initialize(ExtensionHost);
            applicationLinkPresenter.Initialize(ExtensionHost);
        }

        private void GeneralSettingsUIExtensionComposer_DataRelease(object sender, EventArgs e)
        {
            // Releases both presenters in the same order DataInitialize initialized them.
            environmentSettingsPresenter.Release();
            applicationLinkPresenter.Release();
        }

        /// <summary>
        /// Releases the resources used by the component.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            DisplayName = @"AssetManagementSettings";
            DataInitialize += GeneralSettingsUIExtensionComposer_DataInitialize;
            DataRelease += GeneralSettingsUIExtensionComposer_DataRelease;
            ExtensionRegister += SettingsUIExtensionComposer_ExtensionRegister;
        }
    }
}
