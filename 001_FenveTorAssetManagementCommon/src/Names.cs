namespace FenveTor.AssetManagement.Common
{
    /// <summary>
    /// Stores the names oriented to use as strings.
    /// </summary>
    public static class Names
    {
        #region Specify the names of privileges.
        /// <summary>
        /// Specifies the names of privileges that are required by this component.
        /// </summary>
        public static class Privileges
        {
            /// <summary>
            /// Category under which the three privileges below are grouped.
            /// </summary>
            public static readonly string AMMCategoryName = "Asset Management";

            /// <summary>
            /// name is the stored identifier and displayName the text shown to users; changing name
            /// breaks matching with existing privilege records.
            /// </summary>
            public static readonly PrivilegeNames ViewPages = new PrivilegeNames() { name = "ViewAssetManagementPages", displayName = "View Asset Management pages" };
            public static readonly PrivilegeNames ControlTagReferences = new PrivilegeNames() { name = "EditTags", displayName = "Edit Tag Assignments" };
            public static readonly PrivilegeNames CreateTag = new PrivilegeNames() { name = "CreateTags", displayName = "Create Tags" };

            /// <summary>
            /// Built-in document privileges carry no display name, so code reading displayName must
            /// allow null.
            /// </summary>
            public static readonly PrivilegeNames ViewDocumentContent = new PrivilegeNames() { name = "_DOCUMENT_VIEWCONTENT", displayName = null };
            public static readonly PrivilegeNames ViewDocumentRendition = new PrivilegeNames() { name = "_DOCUMENT_VIEWRENDITION", displayName = null };

            public struct PrivilegeNames
            {
                public string name;
                public string displayName;
            }
        }
        #endregion

        #region Specify the names of scripts.
        /// <summary>
        /// Specifies the names of scripts implemented in a server's plugins.
        /// </summary>
        public static class Scripts
        {
            /// <summary>
            /// These must match script names on the server plugins exactly; they are mutable static
            /// fields, so any code can reassign them at run time.
            /// </summary>
            public static string TagsPageVisibilityCheck = "AMMTagsPageIsVisible";
            public static string WhereUsedPageVisibilityCheck = "AMMWhereUsedPageIsVisible";
            public static string WhereUsedManageLinksIsAllowed = "AMMWhereUsedManageLinksIsAllowed";
            public static string TagsManageLinksIsAllowed = "AMMTagsManageLinksIsAllowed";
            public static string UseMainTag = "AMMUseMainTag";
            public static string MainTagDocumentId = "AMMMainTagDocumentId";
        }
        #endregion

        #region Specify the names of properties, proerty sets.
        /// <summary>
        /// Specifies the names of properties, proerty sets.
        /// </summary>
        public static class Propeties
        {
            #region Common properties.

            /// <summary>
            /// Each entry pairs a property name with its property set; FullName joins them as
            /// "CommonPropertySet.AMID".
            /// </summary>
            public static readonly Names ObjectId = new Names() { name = "AMID", propertySetName = ProperySets.Common, displayName = "AMID" };
            public static readonly Names ClassID = new Names() { name = "CLSID", propertySetName = ProperySets.Common, displayName = "CLSID" };
            public static readonly Names Name = new Names() { name = "_INTERNALNAME", propertySetName = ProperySets.Common, displayName = "Internal Name" };
            public static readonly Names DisplayName = new Names() { name = "_DISPLAYNAME", propertySetName = ProperySets.Common, displayName = "Name" };
            #endregion

            #region AMFSObject properties.
            public static readonly Names IsFolder = new Names() { name = "_ISFOLDER", propertySetName = ProperySets.AMFSObject, displayName = null };
            public static readonly Names IconIndex = new Names() { name = "_ICONINDEX", propertySetName = ProperySets.AMFSObject, displayName = null };
            #endregion

            #region AMDocument properties.
            public static readonly Names StatusFlags = new Names() { name = "_STATUS", propertySetName = ProperySets.AMDocument, displayName = null };
            public static readonly Names IsHybrid = new Names() { name = "_ISHYBRID", propertySetName = ProperySets.AMDocument, displayName = null };
            /// <summary>
            /// Kept as the exact stored pattern string; the wildcard characters and identifiers
            /// belong to the name and must not be edited.
            /// </summary>
            public static readonly Names ParentId = new Names() { name = "*XC4800881716f11d1b47b000000000000%", propertySetName = ProperySets.AMDocument, displayName = null };
            public static readonly Names DocTypeId = new Names() { name = "*class%.*XC4800981716F11D1B47B000000000000%", propertySetName = ProperySets.AMDocument, displayName = null };
            public static readonly Names DocLockId = new Names() { name = "_DOCLOCKID", propertySetName = ProperySets.AMDocument, displayName = "ObjectLockID" };
            #endregion

            #region AMFolder properties.
            public static readonly Names FolderTypeId = new Names() { name = "*class%.*X20562E0CDAB9492981078D9437C3B617%", propertySetName = ProperySets.AMFolder, displayName = null };
            #endregion

            #region AMVersionable properties.
            public static readonly Names IsUnderRevision = new Names() { name = "_ISUNDERREVISION", propertySetName = ProperySets.AMVersionable, displayName = null };
            public static readonly Names ContextPath = new Names() { name = "_CONTEXTPATH", propertySetName = ProperySets.AMVersionable, displayName = null };
            public static readonly Names UnderRevisionBy = new Names() { name = "_UNDERREVISIONBY", propertySetName = ProperySets.AMVersionable, displayName = null };
            public static readonly Names WorkPackage = new Names() { name = "_WORKPACKAGE", propertySetName = ProperySets.AMVersionable, displayName = null };
            public static readonly Names WorkPackagePath = new Names() { name = "_WORKPACKAGEPATH", propertySetName = ProperySets.AMVersionable, displayName = null };
            public static readonly Names SubmitReleaseContext = new Names() { name = "_SUBMITRELEASECONTEXT", propertySetName = ProperySets.AMVersionable, displayName = null };
            #endregion

            #region AMDocumentWorkFlow properties.				
            public static readonly Names ToDoPerson = new Names() { name = "_TODOPERSON", propertySetName = ProperySets.AMDocumentWorkFlow, displayName = null };
            #endregion

            /// <summary>
            /// FullName example: ProperySets.AMDocument with "_STATUS" gives
            /// "AMDocumentPropertySet._STATUS".
            /// </summary>
            public struct Names
            {
                public string name;
                public string propertySetName;
                public string displayName;
                public string FullName { get { return this.propertySetName + "." + this.name; } }
            }
        }
        #endregion

        public static class AutoCadTagSyncScripts
        {
            /// <summary>
            /// Script that retrieves the value of the given custom attribute. This script is expected to receive a stream of xml with the xml within:
            /// &lt;AttributeName&gt;someName&lt;AttributeName&gt;&lt;ObjectId&gt;perhaps a document id&lt;ObjectId&gt;.
            /// </summary>
            public const string CustomColumnHeadersScriptName = "AMMGetCustomColumnHeaders";

            /// <summary>
            /// Specifies the script to be implemented by server to get a list of properties to be requested with rest of tags and object info.
            /// Up to Acad connector to send, and AMM to build, the specific list of properties to be requested.
            /// Ex: a UBD (user defined property xx) maybe needed.
            /// </summary>
            public const string PropertiesToBeRequestedScriptName = "AMMPropertiesToBeRequested";

            // The two following constants are put here and in AMM, in order for the script
            // to not have to distinguish between a real custom attribute and
            // a pseudo one meant just to ask for xml-ed object properties.
            public const string GetCustomColumnValuesScriptName = "AMMGetCustomColumnValues";
            /// <summary>
            /// Attribute name that the property-request path sends through the same custom column
            /// script.
            /// </summary>
            public const string CustomColumnAttributeName = "Custom";

            /// <summary>
            /// Script that retrieves the value of a column in the given report for a given section in the given report
            /// This script is expected to receive a stream of xml with the xml within:
            /// &lt;SectionPath&gt;some Section Path&lt;SectionPath&gt;&lt;CustomReportId&gt;perhaps a document id&lt;CustomReportId&gt;.
            /// </summary>
            public const string GetReportHeaderFooterValuesScriptName = "AMMGetReportCustomHeaderValues";

            /// <summary>
            /// Script that retrieves the list of rows given a section in a given report
            /// This script is expected to receive a stream of xml with the xml within:
            /// &lt;SectionPath&gt;some Section Path&lt;SectionPath&gt;&lt;CustomReportId&gt;perhaps a document id&lt;CustomReportId&gt;.
            /// </summary>
            public const string GetReportTableRowValuesScriptName = "AMMGetReportTableRowValues";

            /// <summary>
            /// The name of the range anchoring the header
            /// and footer just within an excel file saved in one report.
            /// </summary>
            public const string ReportHeaderFooterRangeName = "AMMHeaderFooter";

            /// <summary>
            /// The name of the range anchoring the Table
            /// just within an excel file saved in one report.
            /// </summary>
            public const string ReportTableRangeName = "AMMTable";
        }

        /// <seealso cref="PropertySetClass.Name">See this member.</seealso>
        public static class ProperySets
        {
            /// <summary>
            /// These values are joined into property full names, so they must match set names in
            /// the vault exactly.
            /// </summary>
            public const string Common = "CommonPropertySet";
            public const string PropertyDef = "PropertyDefPropertySet";
            public const string AMFSObject = "AMFSObjectPropertySet";
            public const string AMDocumentType = "AMDocumentTypePropertySet";
            public const string AMDocument = "AMDocumentPropertySet";
            public const string AMVersionable = "AMVersionablePropertySet";
            public const string AMFolder = "AMFolderPropertySet";
            public const string AMDocumentWorkFlow = "AMDocumentWorkFlowPropertySet";
        }

    }
}
