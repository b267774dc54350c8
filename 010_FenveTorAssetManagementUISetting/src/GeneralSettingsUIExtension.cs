using System.Runtime.InteropServices;
using FenveTor.AssetManagement.UICommon.UIExtensions;

namespace FenveTor.AssetManagement.UI.Settings
{
    /// <summary>
    /// The CLSID it reports comes from the Guid attribute in braced format, so changing the
    /// attribute changes the registered identity.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("2FC17179-3488-4D73-AB19-C918F2C2951E")]
    public class GeneralSettingsUIExtension : AbstractUIBehaviorRegistrar
    {
        #region Constructors

        /// <summary>
        /// The pages and handlers come from the composer.
        /// </summary>
        public GeneralSettingsUIExtension()
            : base(new GeneralSettingsUIExtensionComposer())
        {
            // void
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the name of the Extension UI.
        /// </summary>
        protected override string ExtensionName => typeof(GeneralSettingsUIExtension).Name;

        /// <summary>
        /// Gets the CLSID of the Extension UI.
        /// </summary>
        protected override string ExtensionClsid => typeof(GeneralSettingsUIExtension).GUID.ToString(@"B");

        #endregion
    }
}
