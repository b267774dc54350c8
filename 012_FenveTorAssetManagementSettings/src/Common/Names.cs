/*
 * Central string names for settings: four top-level names and, under Legacy, a property set name,
 * property names and many tag names. Lookups and writes that use these fields depend only on the
 * string values, not on the field identifiers.
 */
namespace FenveTor.AssetManagement.Settings.Common{
    /// <summary>
    /// The fields are static, not const, so callers read the values at run time from this class
    /// instead of having them copied into their own compiled code.
    /// </summary>
    public static class Names
    {
        /// <summary>
        /// Each of the four top-level values equals its field name.
        /// </summary>
        public static string NewTagsFolderIsSelectable = "NewTagsFolderIsSelectable";

        public static string RefPlaceholderDocType = "RefPlaceholderDocType";

        public static string Tag2TagReferencesAreVisible = "Tag2TagReferencesAreVisible";

        public static string TagSyncReportDocumentType = "TagSyncReportDocumentType";

        /// <summary>
        /// Referenced as Names.Legacy.X.
        /// </summary>
        public static class Legacy
        {
            /// <summary>
            /// If passed to the writer base class as set and property names, this and
            /// GeneralSettingsPropertyName form "psMaximoLinkSettings.GeneralSettingsXML_MEMO".
            /// </summary>
            public static string StoragePropertySetName = "psMaximoLinkSettings";

            public static string GeneralSettingsPropertyName = "GeneralSettingsXML_MEMO";

            public static string GeneralSettingsTagName = "GeneralSettings";
            public static string PropertiesTagName = "Properties";
            public static string TagDocType = "TagDocType";

            public static string ObjectApplicationProperty = "ObjectApplicationProperty";
            public static string ObjectDescriptionProperty = "ObjectDescriptionProperty";
            public static string ObjectNumberProperty = "ObjectNumberProperty";

            public static string PBSLevelProperty = "PBSLevelProperty";
            public static string SearchAllPropsObj = "SearchAllPropsObj";
            public static string TagViewName = "TagViewName";

            public static string DocumentAssetNumberProperty = "DocumentAssetNumberProperty";
            public static string DocumentDescription1Property = "DocumentDescription1Property";
            public static string DocumentDescription2Property = "DocumentDescription2Property";

            public static string SearchAllPropsDoc = "SearchAllPropsDoc";
            public static string DocViewName = "DocViewName";
            public static string DocRefType = "DocRefType";
            public static string ReferenceDirection = "ReferenceDirection";

            public static string StatusMaintenanceProperty = "StatusMaintenanceProperty";
            public static string RegularExpression = "RegularExpression";

            /// <summary>
            /// Like GeneralSettingsPropertyName, the value carries a suffix that the field name
            /// lacks; the value is what gets matched.
            /// </summary>
            public static string ConfigurationPropertyName = "SettingsXML_MEMO";

            public static string LastChangedPropertyName = "LastChanged_DATE";

            /// <summary>
            /// This value, and those of ApplicationNameTagName and ApplicationVersionTagName,
            /// differ from their field names. When tracing stored text, search by value rather than
            /// by identifier.
            /// </summary>
            public static string ConfigurationSettingsTagName = "AMMMaximoLink";

            public static string ApplicationNameTagName = "MMSSysteem";

            public static string ApplicationVersionTagName = "MaximoVersion";

            public static string DBConnectStringTagName = "DBConnectString";

            public static string RootURLTagName = "RootURL";

            public static string UseDocumentsPropertiesTagName = "UseDocumentsProperties";
            public static string UseObjectSiteSeparatorName = "UseObjectSiteSeparator";
            public static string ObjectSiteSeparatorTagName = "ObjectSiteSeparator";

            public static string ImportTagName = "Import";

            public static string UploadHandlerTagName = "UploadHandler";

            public static string AttachmentPathTagName = "AttachmentPath";

            public static string AttachmentTypeTagName = "AttachmentType";

            public static string AccountMappingsTagName = "AccountMappings";

            public static string AccountMappingTagName = "AccountMapping";

            public static string MeridianUserTagName = "MeridianUser";

            public static string MaximoUserTagName = "MaximoUser";

            public static string MaximoPasswordTagName = "MaximoPassword";

            public static string DisplayReferenceTypesTagName = "DisplayReferenceTypes";

            public static string RWOColumnsTagName = "RWOColumns";

            public static string RWOColumnTagName = "RWOColumn";

            /// <summary>
            /// Several values in this area are short common words such as "Column", "Header",
            /// "Width", "Property" and "Name". A text search for the value alone also finds
            /// unrelated matches, so search for the field instead.
            /// </summary>
            public static string RWOColumnColumnTagName = "Column";

            public static string RWOColumnHeaderTagName = "Header";

            public static string RWOColumnWidthTagName = "Width";

            public static string FiltersTagName = "Filters";

            public static string FilterTagName = "Filter";

            public static string FilterPropertyTagName = "Property";

            public static string FilterArgumentTagName = "Argument";

            public static string FilterObjectTypeTagName = "ObjectType";

            public static string FilterOperatorTagName = "Operator";

            public static string FilterUseSiteIDTagName = "UseSiteID";
            public static string FilterSiteSeparatorTagName = "SiteSeparator";
            public static string FilterIgnoreSiteIDTagName = "IgnoreSiteID";

            public static string FilterCharacterCountTagName = "CharacterCount";

            public static string FilterQueryTagName = "Query";

            public static string OutputDevicesTagName = "OutputDevices";

            public static string OutputDeviceTagName = "OutputDevice";

            public static string OutputDeviceDeviceTagName = "Device";

            public static string OutputDeviceNameTagName = "Name";

            public static string OutputDriversTagName = "OutputDrivers";

            public static string OutputDriverTagName = "OutputDriver";

            public static string OutputDriverExtensionsTagName = "Extensions";

            public static string OutputDriverProgIDTagName = "ProgID";

            public static string OutputDriverOptionsTagName = "Options";

            /// <summary>
            /// These two values begin with an underscore, and the underscore is part of the string
            /// that gets compared.
            /// </summary>
            public static string NameOfStoredPropertyDefCollectionForDefaultTagView = "_ObjectProperties";

            public static string NameOfStoredPropertyDefCollectionForDefaultDocumentView = "_DocumentTags";
        }
    }
}
