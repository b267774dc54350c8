/*
 * Per-user settings for the tag UI: three search strings, the column layouts of the link manager's
 * two grids and of the Tags4Tag page's grid, both held as strings, and the link manager window's
 * location and size. Each property reads and writes the ApplicationSettingsBase indexer under a
 * key equal to its own name. Renaming a property without changing its key string makes the lookup
 * fail at run time.
 */
namespace FenveTor.AssetManagement.UI.Tags4Tag.Properties {

    /// <summary>
    /// The user's search parameters, grid column widths and window place of the tag-to-tag link manager, and the column widths of the Tags4Tag page.
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        /// <summary>
        /// Synchronized wraps the one shared instance so that its indexer can be used from more
        /// than one thread. The instance is built when the type is first initialized.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            // Every caller gets the same instance, so a value set in one place is read back
            // everywhere else.
            get { return defaultInstance; }
        }

        /// <summary>
        /// User scope makes the value writable per user. The empty default is what the getter
        /// returns before any value has been stored.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SearchParameter_ObjectNumber {
            // The cast cannot fail for the property's own key, because the stored value has the
            // property's declared type.
            get { return ((string)(this["SearchParameter_ObjectNumber"])); }
            set { this["SearchParameter_ObjectNumber"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SearchParameter_Description {
            get { return ((string)(this["SearchParameter_Description"])); }
            set { this["SearchParameter_Description"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SearchParameter_ObjectType {
            get { return ((string)(this["SearchParameter_ObjectType"])); }
            set { this["SearchParameter_ObjectType"] = value; }
        }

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
        /// The "0, 0" default is turned into Point(0, 0) by Point's type converter.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0, 0")]
        public global::System.Drawing.Point LinkManagerForm_Location {
            get { return ((global::System.Drawing.Point)(this["LinkManagerForm_Location"])); }
            set { this["LinkManagerForm_Location"] = value; }
        }

        /// <summary>
        /// The default gives a Size with width 0 and height 0.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0, 0")]
        public global::System.Drawing.Size LinkManagerForm_Size {
            get { return ((global::System.Drawing.Size)(this["LinkManagerForm_Size"])); }
            set { this["LinkManagerForm_Size"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string Tags4TagForm_DataGridViews_Columns {
            get { return ((string)(this["Tags4TagForm_DataGridViews_Columns"])); }
            set { this["Tags4TagForm_DataGridViews_Columns"] = value; }
        }
    }
}
