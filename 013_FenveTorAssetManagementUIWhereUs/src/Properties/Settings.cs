/*
 * User-scoped settings of this assembly. Each is stored per user by the .NET settings system and
 * read or written through the base class's string-keyed indexer, with a cast to its declared type.
 * Every caller shares the single instance behind Default, so a value written in one place is seen
 * everywhere, but it is persisted only when the settings are saved.
 */
namespace FenveTor.AssetManagement.UI.WhereUsed.Properties {

    /// <summary>
    /// The user's search parameters, grid column widths and window place of the where-used link manager, and the document viewer's always-on-top choice.
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        /// <summary>
        /// Synchronized wraps the one instance so that threads can read and write it safely.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get { return defaultInstance; }
        }

        /// <summary>
        /// User scope makes the value writable at run time. The empty default means a fresh user
        /// reads "" and never null.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SearchParameter_DocumentName {
            // The indexer key must equal the property name exactly; a key with no matching setting
            // throws when it is accessed.
            get { return ((string)(this["SearchParameter_DocumentName"])); }
            set { this["SearchParameter_DocumentName"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SearchParameter_Description {
            get { return ((string)(this["SearchParameter_Description"])); }
            set { this["SearchParameter_Description"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SearchParameter_DocumentType {
            get { return ((string)(this["SearchParameter_DocumentType"])); }
            set { this["SearchParameter_DocumentType"] = value; }
        }

        /// <summary>
        /// The whole grid column layout is kept in one string, whose format is set by whoever
        /// writes it.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LinkManagerForm_ReferencedDataGridViews_Columns {
            get { return ((string)(this["LinkManagerForm_ReferencedDataGridViews_Columns"])); }
            set { this["LinkManagerForm_ReferencedDataGridViews_Columns"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LinkManagerForm_FoundDataGridViews_Columns {
            get { return ((string)(this["LinkManagerForm_FoundDataGridViews_Columns"])); }
            set { this["LinkManagerForm_FoundDataGridViews_Columns"] = value; }
        }

        /// <summary>
        /// The string "0, 0" is converted to Point(0, 0) when the setting is first read.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0, 0")]
        public global::System.Drawing.Point LinkManagerForm_Location {
            get { return ((global::System.Drawing.Point)(this["LinkManagerForm_Location"])); }
            set { this["LinkManagerForm_Location"] = value; }
        }

        /// <summary>
        /// Before any size has been saved, a reader gets Size(0, 0).
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0, 0")]
        public global::System.Drawing.Size LinkManagerForm_Size {
            get { return ((global::System.Drawing.Size)(this["LinkManagerForm_Size"])); }
            set { this["LinkManagerForm_Size"] = value; }
        }

        /// <summary>
        /// The string "False" is converted to the bool false.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool DocumentViewerForm_TopMost {
            get { return ((bool)(this["DocumentViewerForm_TopMost"])); }
            set { this["DocumentViewerForm_TopMost"] = value; }
        }
    }
}
