/*
 * Name constants shared by the extensions: internal document type names, the privilege name and
 * category that SettingsExtensionComposer creates at registration, and the names of the rendition
 * lookup lists.
 */
namespace FenveTor.Publisher.MeridianUI { 
internal class MeridianKnownNames {
		public const string HYBRIDPART_DOCUMENTTYPE_INTERNALNAME = "_HybridPartDocument";
		public const string EMERGENCY_DOCUMENTTYPE_INTERNALNAME = "_EmergencyDocument_68A072001F47417984E4198BBC3F020B";

        #region Privileges

        /// <summary>
        /// Registration looks for this exact name before creating the privilege, so the value must
        /// match what is already in the environment.
        /// </summary>
        public const string PublishPrivilege = "PublishDocument";
        public const string PublishPrivilegeCategory = "BC Publisher";
        #endregion
        #region Lookups

        public const string RenditionPageSizeLookup = "Rendition Page Size";
        public const string RenditionLayoutLookup = "Rendition Page Layout";
        public const string RenditionOrientationLookup = "Rendition Page Orientation";
        public const string RenditionColorLookup = "Rendition Page Color";
        public const string RenditionPenTableLookup = "Rendition Page Pen Table";
        public const string RenditionXODResolutionsLookup = "Rendition Page XOD Resolution";
        public const string RenditionPrintQualityLookup = "Rendition Print Quality";
        public const string RenditionTransTableLookup = "Rendition Layer translation table";

        #endregion
    }
}
