/*
 * Reads the legacy XML configuration stored in a Meridian environment property and turns it into a
 * list of ApplicationLinkSet objects. The base loader hands the XML document to Parse, which walks
 * each child of the root configuration element and passes it to LoadApplicationLink.
 * LoadApplicationLink fills each section of the set with one small reader per section, and
 * LoadList handles the repeated sections through a per-item delegate. Each reader returns null
 * when none of its values were read, so absent sections stay null instead of becoming empty
 * objects. Any failure during parsing is rethrown as a SetLoaderException that carries the
 * original exception.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using FenveTor.InnoCielo.Meridian.Server;

using FenveTor.AssetManagement.Settings.Common;
using static FenveTor.AssetManagement.Settings.Common.Names;

namespace FenveTor.AssetManagement.Settings.ApplicationLink.Implementation
{
    /// <summary>
    /// Implements loading of general properties from legacy formatted XML located in meridaian environmen settings.
    /// </summary>
    public class LegacyPropertyLoader : AbstractSetFromMeridianEnvironmentLoader<List<ApplicationLinkSet>>
    {
        /// <summary>
        /// Passes the legacy property set name and property name to the base loader.
        /// LegacyPropertyWriter passes the same pair, so reading and writing target the same stored
        /// property.
        /// </summary>
        public LegacyPropertyLoader(BCRepository repository)
            : base(repository, Legacy.StoragePropertySetName, Legacy.ConfigurationPropertyName)
        {
        }
        #region AbstarctSetLoader<> interface implementation
        protected override void Parse(XmlDocument document)
        {
            try
            {
                // The leading slash matches only a root element with the configuration tag. A
                // document whose root has another name yields no sets and raises no error.
                XmlNode configNode = document.SelectSingleNode("/" + Legacy.ConfigurationSettingsTagName);
                if (configNode != null)
                {
                    // Each child of the root becomes its own link set, in document order, and the
                    // set takes the child's name.
                    foreach (XmlNode node in configNode.ChildNodes)
                    {
                        if (node != null)
                        {
                            ApplicationLinkSet set = new ApplicationLinkSet();
                            set.Name = node.Name;

                            // Falls back to the resource default name when the node yields no
                            // name.
                            if (set.Name == null)
                                set.Name = AssetManagement_Settings.DefaultApplicationLinkName;

                            LoadApplicationLink(node, set);
                            // The set field is inherited from the base loader, and each parsed
                            // link set is appended to it.
                            this.set.Add(set);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The original exception is kept as the inner exception, so callers see one
                // exception type whichever step failed.
                throw new SetLoaderException(AssetManagement_Settings.ApplicationLink_LPLoader_ErrMsg_XmlParsingError, ex);
            }
        }
        #endregion

        #region helpers
        /// <summary>
        /// Each section is looked up by tag name under the link node, so the order of elements in
        /// the XML does not matter. A missing section leaves its property null.
        /// </summary>
        private void LoadApplicationLink(XmlNode linkNode, ApplicationLinkSet linkSet)
        {
            linkSet.System = LoadSystem(linkNode); 
            linkSet.DB = loadDBSettings(linkNode);
            linkSet.Connection = LoadConnectionSettings(linkNode);
            linkSet.Import = LoadImportSettings(linkNode);
            linkSet.AccountMappings = LoadList<AccountMappingSettings>(linkNode, Legacy.AccountMappingsTagName, Legacy.AccountMappingTagName, LoadAccountMapping);
            linkSet.ReferenceTypes = LoadDiplayReferenceTypes(linkNode);
            linkSet.RwoColumns = LoadList<RwoColumn>(linkNode, Legacy.RWOColumnsTagName, Legacy.RWOColumnTagName, LoadRwoColumn);
            linkSet.Filters = LoadList<FilterSettings>(linkNode, Legacy.FiltersTagName, Legacy.FilterTagName, LoadFilter);
            linkSet.OutputDevices = LoadList<OutputDeviceSettings>(linkNode, Legacy.OutputDevicesTagName, Legacy.OutputDeviceTagName, LoadOutputDevice);
            linkSet.OutputDrivers = LoadList<OutputDriverSettings>(linkNode, Legacy.OutputDriversTagName, Legacy.OutputDriverTagName, LoadOutputDriver);
        }

        private AmSystemSettings LoadSystem(XmlNode linkNode)
        {
            AmSystemSettings system = new AmSystemSettings(GetStoredValue(linkNode, Legacy.ApplicationNameTagName),
                                                         GetStoredValue(linkNode, Legacy.ApplicationVersionTagName));
            // The system entry is kept when either name or version was read. When both are null
            // the property stays null.
            return ((system.Name != null) || (system.Version != null)) ? system : null;
        }

        /// <summary>
        /// Reads one item element into an object, or returns null so LoadList skips that item.
        /// </summary>
        private delegate T LoadListItemMembers<T>(XmlNode itemNode) where T : class;
        /// <summary>
        /// Finds the list element under the link node and loads each child that matches the item
        /// tag. A missing list element gives null, and so does a list whose items all load to null;
        /// for example, three filter items with one blank give a list of two.
        /// </summary>
        private static IList<T> LoadList<T>(XmlNode linkNode, string listTagName, string itemTagName, LoadListItemMembers<T> itemLoad) where T : class, new()
        {
            XmlNode listNode = linkNode.SelectSingleNode(listTagName);
            if (listNode == null)
                return null;

            List<T> list = new List<T>();
            foreach (XmlNode itemNode in listNode.SelectNodes(itemTagName))
            {
                T item = itemLoad(itemNode);
                if (item != null)
                    list.Add(item);
            }
            return (list.Count > 0) ? list : null;
        }

        private DBSettings loadDBSettings(XmlNode linkNode)
        {
            const char jointTokenSeparator = ';';
            const string PasswordToken = "Pwd=";

            // The stored value is a semicolon-joined connection string that may hold a Pwd= token.
            // The password is split into its own field and the other tokens are rejoined, so
            // "Server=a;Pwd=x;Db=b" gives connection string "Server=a;Db=b" and password "x".
            string joinedTokenString = GetStoredValue(linkNode, Legacy.DBConnectStringTagName);
            if (string.IsNullOrEmpty(joinedTokenString))
                return null;

            string[] tokens = joinedTokenString.Split(jointTokenSeparator);
            string cstring=null, password=null;
            foreach (string token in tokens)
            {
                // Pwd= tokens are removed until one with a non-empty value has been taken, and any
                // later Pwd= token stays in the connection string. The prefix match is
                // case-sensitive. A separator is added only after non-empty text, so "a;;b" stays
                // "a;;b" while ";a" becomes "a".
                if (string.IsNullOrEmpty(password) && token.StartsWith(PasswordToken))
                    password = token.Remove(0, PasswordToken.Length);
                else
                    cstring += ((string.IsNullOrEmpty(cstring)) ? string.Empty : jointTokenSeparator.ToString()) + token;
            }
            // An empty result becomes null, for example when the string held only the password
            // token.
            if (string.IsNullOrEmpty(cstring))
                cstring = null;

            // The settings are dropped only when both the connection string and the password are
            // empty.
            return (!string.IsNullOrEmpty(cstring) || !string.IsNullOrEmpty(password))
                ? new DBSettings(cstring, password) : null;
        }

        private ConnectionSettings LoadConnectionSettings(XmlNode linkNode)
        {
            ConnectionSettings conn = new ConnectionSettings(BoolConvert(GetStoredValue(linkNode, Legacy.UseDocumentsPropertiesTagName)),
                                                             GetStoredValue(linkNode, Legacy.RootURLTagName),
                                                             BoolConvert(GetStoredValue(linkNode, Legacy.UseObjectSiteSeparatorName)),
                                                             GetStoredValue(linkNode, Legacy.ObjectSiteSeparatorTagName));
            // The settings are dropped only when the root URL, the separator text and the
            // separator flag are all absent.
            return ((conn.RootUrl == null) && (conn.ObjectSiteSeparator == null) && (!conn.UseObjectSiteSeparator.HasValue))
                ? null : conn;
        }

        private ImportSettings LoadImportSettings(XmlNode linkNode)
        {
            XmlNode importNode = linkNode.SelectSingleNode(Legacy.ImportTagName);
            if (importNode == null)
                return null;

            // An empty attachment type is treated as absent and is not converted into a document
            // type id.
            string documentType = GetStoredValue(importNode, Legacy.AttachmentTypeTagName);
            ImportSettings import = new ImportSettings(GetStoredValue(importNode, Legacy.UploadHandlerTagName),
                GetStoredValue(importNode, Legacy.AttachmentPathTagName),
                string.IsNullOrEmpty(documentType) ? null : (MeridianDocumentTypeId)documentType);

            // The import settings are kept if the path, document type or upload handler was read.
            return ((import.Path == null) && (import.DocumentType == null) && (import.UploadHandler == null))
                ? null : import;
        }

        private AccountMappingSettings LoadAccountMapping(XmlNode node)
        {
            AccountMappingSettings mappings = new AccountMappingSettings(GetStoredValue(node, Legacy.MeridianUserTagName),
                GetStoredValue(node, Legacy.MaximoUserTagName),
                GetStoredValue(node, Legacy.MaximoPasswordTagName));

            // A mapping is dropped only when the Meridian user, user and password are all null.
            return ((mappings.MeridianUser == null) && (mappings.User == null) && (mappings.Password == null))
                ? null : mappings;
        }

        private IList<MeridianReferenceTypeDisplayId> LoadDiplayReferenceTypes(XmlNode linkNode)
        {
            const char typeTokenSeparator = ',';

            // The stored value is a comma-separated list of display ids, and empty entries are
            // skipped. "A,,B," gives [A, B], while "," gives null because no id remains.
            string typeString = GetStoredValue(linkNode, Legacy.DisplayReferenceTypesTagName);
            if (typeString == null)
                return null;
            List<MeridianReferenceTypeDisplayId> displayReferenceTypes = new List<MeridianReferenceTypeDisplayId>();
            foreach(string typeName in typeString.Split(typeTokenSeparator))
                if(!string.IsNullOrEmpty(typeName))
                    displayReferenceTypes.Add((MeridianReferenceTypeDisplayId)typeName);
            return (displayReferenceTypes.Count > 0) ? displayReferenceTypes : null;
        }

        private RwoColumn LoadRwoColumn(XmlNode node)
        {
            RwoColumn column = new RwoColumn(GetStoredValue(node, Legacy.RWOColumnColumnTagName),
                GetStoredValue(node, Legacy.RWOColumnHeaderTagName),
                UshortConvert(GetStoredValue(node, Legacy.RWOColumnWidthTagName)));

            // A column is kept if its name, header or width was read. The width is converted with
            // the unsigned short helper.
            return ((column.Header == null) && (column.Name == null) && (column.Width == null))
                ? null : column;
        }

        private FilterSettings LoadFilter(XmlNode node)
        {
            // The nine values are read in constructor order, and the filter is returned unless
            // every one of them is null.
            FilterSettings filter = new FilterSettings((MeridianPropertyId)GetStoredValue(node, Legacy.FilterPropertyTagName),
                            GetStoredValue(node, Legacy.FilterObjectTypeTagName),
                            GetStoredValue(node, Legacy.FilterArgumentTagName),
                            UshortConvert(GetStoredValue(node, Legacy.FilterCharacterCountTagName)),
                            GetStoredValue(node, Legacy.FilterOperatorTagName),
                            GetStoredValue(node, Legacy.FilterQueryTagName),
                            BoolConvert(GetStoredValue(node, Legacy.FilterUseSiteIDTagName)),
                            BoolConvert(GetStoredValue(node, Legacy.FilterIgnoreSiteIDTagName)),
                            GetStoredValue(node, Legacy.FilterSiteSeparatorTagName));
            return ((filter.MeridianProperty == null)
                && (filter.ObjectType == null)
                && (filter.Argument == null)
                && (filter.SignificantCharactersCount == null)
                && (filter.Criteria == null)
                && (filter.LookupQuery == null)
                && (filter.UseSiteId == null)
                && (filter.IgnoreSiteId == null)
                && (filter.SiteSeparator == null))
                ? null : filter;
        }

        private OutputDeviceSettings LoadOutputDevice(XmlNode node)
        {
            OutputDeviceSettings device = new OutputDeviceSettings(GetStoredValue(node, Legacy.OutputDeviceDeviceTagName),
                GetStoredValue(node, Legacy.OutputDeviceNameTagName));

            // A device is dropped only when both its device and its name are null.
            return ((device.Device == null) && (device.Name == null))
                ? null : device;
        }

        private OutputDriverSettings LoadOutputDriver(XmlNode node)
        {
            OutputDriverSettings driver = new OutputDriverSettings(GetStoredValue(node, Legacy.OutputDriverExtensionsTagName),
                GetStoredValue(node, Legacy.OutputDriverProgIDTagName), GetStoredValue(node, Legacy.OutputDriverOptionsTagName));

            // A driver is dropped only when its extensions, program id and options are all null.
            return ((driver.FileExtensions == null) && (driver.ProgramId == null) && (driver.Options == null))
                ? null : driver;
        }
        #endregion //helpers
    }
}
