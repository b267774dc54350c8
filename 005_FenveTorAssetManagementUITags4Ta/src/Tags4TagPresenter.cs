/*
 * Tracks environment settings for a BCExtension across its data lifecycle. The constructor
 * subscribes to DataInitialize, which loads the settings from the host repository, and to
 * DataRelease, which clears them. Both factory methods hand this instance to each new
 * Tags4TagFormPresenter.
 */
namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    using System;

    using FenveTor.AssetManagement.Common;
    using FenveTor.AssetManagement.Settings.Common;
    using FenveTor.AssetManagement.Settings.Environment;
    using FenveTor.AssetManagement.Settings.Environment.Implementation;
    using FenveTor.InnoCielo.Meridian.Design;
    using FenveTor.InnoCielo.Meridian.Server;

    using log4net;

    internal class Tags4TagPresenter
    {
        private static readonly ILog logger = LogManager.GetLogger(typeof(Tags4TagPresenter));

        public Tags4TagPresenter(BCExtension extension)
        {
            // The check comes before the event subscriptions below, which would otherwise
            // dereference a null extension.
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            this.Extension = extension;
            this.Extension.DataInitialize += this.ExtensionDataInitialize;
            this.Extension.DataRelease += this.ExtensionDataRelease;
        }

        public BCExtension Extension { get; private set; }

        public EnvironmentSet EnvironmentSettings { get; private set; }

        public ITags4TagFormPresenter GetDocumentListPagePresenter()
        {
            return new Tags4TagFormPresenter(this);
        }

        /// <summary>
        /// EnvironmentSettings stays null until DataInitialize is raised and becomes null again
        /// after DataRelease, so code that reads it must allow for null.
        /// </summary>
        private void ExtensionDataInitialize(object sender, InitializeEventArgs args)
        {
            this.EnvironmentSettings = LoadEnvironmentSettings(args.Host.Repository);
        }

        private void ExtensionDataRelease(object sender, EventArgs args)
        {
            this.EnvironmentSettings = null;
        }

        private EnvironmentSet LoadEnvironmentSettings(BCRepository repository)
        {
            EnvironmentSet result;
            try
            {
                using (ISetLoader<EnvironmentSet> loader = new LegacyPropertyLoader(repository))
                {
                    result = loader.Load(false);
                }
            }
            catch (AssetManagementException ex)
            {
                // Only AssetManagementException is caught here: it is logged as a warning and a
                // newly constructed EnvironmentSet is used instead, so any other exception reaches
                // the code that raised DataInitialize.
                logger.Warn(AssetManagement_UI_Tags4Tag.ITags4TagFormPresenter_WarningMessage_CannonLoadEvironmentSettings, ex);
                result = new EnvironmentSet();
            }

            return result;
        }

        /// <summary>
        /// Builds the same presenter as GetDocumentListPagePresenter but returns the concrete type.
        /// </summary>
        public Tags4TagFormPresenter CreateDocumentListPagePresenter() => new Tags4TagFormPresenter(this);

    }
}
