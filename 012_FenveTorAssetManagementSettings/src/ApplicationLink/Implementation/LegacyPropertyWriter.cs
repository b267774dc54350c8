/*
 * Serializes a sequence of ApplicationLinkSet objects into the legacy XML layout that
 * LegacyPropertyLoader reads, then records when the change happened. The base writer calls
 * MergeSetToXml with a document. MergeSetToXml empties or creates the root configuration element
 * and rebuilds one child per set through mergeSubset. mergeSubset writes each section through its
 * own merge method, and mergeList handles repeated sections through a per-item delegate. Null
 * sections and null list items produce no elements. OnDataWritten, the base writer's hook, then
 * saves the repository's server time into a separate date-time property of the same property set.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

using FenveTor.InnoCielo.Meridian.Server;

using FenveTor.AssetManagement.Settings.Common;
using static FenveTor.AssetManagement.Settings.Common.Names;

namespace FenveTor.AssetManagement.Settings.ApplicationLink.Implementation
{
    internal class LegacyPropertyWriter : AbstractSetToMeridianEnvironmentWriter<IEnumerable<ApplicationLinkSet>>
    {
        /// <summary>
        /// Uses the same property set and property names as LegacyPropertyLoader, so the loader
        /// reads back what this writer stores.
        /// </summary>
        public LegacyPropertyWriter(BCRepository repository)
            : base(repository, Legacy.StoragePropertySetName, Legacy.ConfigurationPropertyName)
        {
        }
        #region AbstractSetSerializer<> implementation

        protected override void MergeSetToXml(XmlDocument setDocument, IEnumerable<ApplicationLinkSet> set)
        {
            try
            {
                // If the root already exists, RemoveAll clears its children and also its
                // attributes. The stored configuration is therefore replaced by the given sets
                // rather than merged with them. If the root is missing, it is created as the
                // document element.
                XmlNode configNode = setDocument.SelectSingleNode("/" + Legacy.ConfigurationSettingsTagName);
                if (configNode == null)
                    configNode = setDocument.AppendChild(setDocument.CreateNode(XmlNodeType.Element, Legacy.ConfigurationSettingsTagName, null));
                else
                    configNode.RemoveAll();

                // Sets are written in enumeration order, each as its own child of the root.
                foreach (ApplicationLinkSet s in set)
                {
                    mergeSubset(configNode, setDocument, s);
                }
            }
            catch (Exception ex)
            {
                // The original exception is kept inside, so any failure while building the XML
                // surfaces as a single SetWriterException type.
                throw new SetWriterException(AssetManagement_Settings.ApplicationLink_LPWriter_ErrMsg_mergingSetToXmlIsFailed, ex);
            }
        }

        private void mergeSubset(XmlNode listNode, XmlDocument document, ApplicationLinkSet set)
        {
            // The set name becomes the element name, so it must be a valid XML name. An invalid
            // name makes element creation throw, and MergeSetToXml reports that as a
            // SetWriterException. Duplicate names give sibling elements with the same tag, which
            // the loader reads as separate sets.
            XmlNode linkNode = listNode.AppendChild(document.CreateNode(XmlNodeType.Element, set.Name, null));
            // Scalar sections go directly under the link element and the import settings go under
            // their own child. This matches where the loader looks them up.
            mergeAmSystem(linkNode, document, set.System);
            mergeDbSettings(linkNode, document, set.DB);
            mergeConnectionSettings(linkNode, document, set.Connection);
            mergeImportSettings(linkNode, document, set.Import);

            mergeList(linkNode, document, Legacy.AccountMappingsTagName, Legacy.AccountMappingTagName, set.AccountMappings, mergeAccountMapping);
            mergeDisplayReferenceTypes(linkNode, document, set.ReferenceTypes);
            mergeList(linkNode, document, Legacy.RWOColumnsTagName, Legacy.RWOColumnTagName, set.RwoColumns, mergeRWOColumn);
            mergeList(linkNode, document, Legacy.FiltersTagName, Legacy.FilterTagName, set.Filters, mergeFilter);
            mergeList(linkNode, document, Legacy.OutputDevicesTagName, Legacy.OutputDeviceTagName, set.OutputDevices, mergeOutputDevice);
            mergeList(linkNode, document, Legacy.OutputDriversTagName, Legacy.OutputDriverTagName, set.OutputDrivers, mergeOutputDriver);
        }

        private delegate void mergeListItem<ItemT>(XmlNode itemNode, XmlDocument document, ItemT item);
        /// <summary>
        /// A null list writes nothing, while an empty list writes an empty list element; the loader
        /// reads both back as null. Each non-null item gets its own item element, which is appended
        /// before the item merger fills it.
        /// </summary>
        private static void mergeList<ItemT>(XmlNode linkNode, XmlDocument document,
            string listNodeName, string itemNodeName, IList<ItemT> list, mergeListItem<ItemT> merger)
        {
            if (list == null)
                return;

            XmlNode sublistNode = linkNode.AppendChild(document.CreateNode(XmlNodeType.Element, listNodeName, null));
            foreach (ItemT item in list)
            {
                if (item != null)
                    merger(sublistNode.AppendChild(document.CreateNode(XmlNodeType.Element, itemNodeName, null)), document, item);
            }
        }

        private void mergeAmSystem(XmlNode linkNode, XmlDocument document, AmSystemSettings system)
        {
            if (system == null)
                return;

            // Name and version are written directly under the link element, where LoadSystem reads
            // them.
            SetValueNode(document, linkNode, Legacy.ApplicationNameTagName, system.Name);
            SetValueNode(document, linkNode, Legacy.ApplicationVersionTagName, system.Version);
        }

        private void mergeDbSettings(XmlNode linkNode, XmlDocument document, DBSettings settings)
        {
            if (settings == null)
                return;

            const char jointTokenSeparator = ';';
            const string PasswordToken = "Pwd=";

            // Puts the password back into the connection string as a trailing Pwd= token,
            // reversing the loader's split. Connection string "Server=a;Db=b" with password "x" is
            // stored as "Server=a;Db=b;Pwd=x", and a password alone as "Pwd=x".
            string joinedTokenString = settings.ConnectionString;
            if (!string.IsNullOrEmpty(settings.Password))
            {
                // The separator is added only when connection text comes before the password
                // token.
                if (!string.IsNullOrEmpty(joinedTokenString))
                    joinedTokenString += jointTokenSeparator.ToString();
                joinedTokenString += PasswordToken + settings.Password;
            }

            // With no password, the connection string is stored as it is.
            SetValueNode(document, linkNode, Legacy.DBConnectStringTagName, joinedTokenString);
        }

        private void mergeConnectionSettings(XmlNode linkNode, XmlDocument document, ConnectionSettings settings)
        {
            if (settings == null)
                return;

            // Flags are written as "1" for true and "0" for false, passed explicitly as the true
            // and false text.
            SetValueNode(document, linkNode, Legacy.UseDocumentsPropertiesTagName, settings.UseDocumentsProperties, "1", "0");
            SetValueNode(document, linkNode, Legacy.RootURLTagName, settings.RootUrl);
            SetValueNode(document, linkNode, Legacy.UseObjectSiteSeparatorName, settings.UseObjectSiteSeparator, "1", "0");
            SetValueNode(document, linkNode, Legacy.ObjectSiteSeparatorTagName, settings.ObjectSiteSeparator);
        }

        private void mergeImportSettings(XmlNode linkNode, XmlDocument document, ImportSettings settings)
        {
            if (settings == null)
                return;

            // The import values get their own child element because LoadImportSettings reads them
            // from under that element.
            XmlNode importNode = linkNode.AppendChild(document.CreateNode(XmlNodeType.Element, Legacy.ImportTagName, null));
            SetValueNode(document, importNode, Legacy.AttachmentTypeTagName, settings.DocumentType);
            SetValueNode(document, importNode, Legacy.UploadHandlerTagName, settings.UploadHandler);
            SetValueNode(document, importNode, Legacy.AttachmentPathTagName, settings.Path);
        }

        private void mergeAccountMapping(XmlNode itemNode, XmlDocument document, AccountMappingSettings mappings)
        {
            if (mappings == null)
                return;

            SetValueNode(document, itemNode, Legacy.MeridianUserTagName, mappings.MeridianUser);
            SetValueNode(document, itemNode, Legacy.MaximoUserTagName, mappings.User);
            SetValueNode(document, itemNode, Legacy.MaximoPasswordTagName, mappings.Password);
        }

        private void mergeDisplayReferenceTypes(XmlNode linkNode, XmlDocument document, IList<MeridianReferenceTypeDisplayId> displayReferenceTypes)
        {
            if (displayReferenceTypes == null)
                return;

            const char typeTokenSeparator = ',';

            // Each id is followed by a comma and the final comma is then removed, so [A, B]
            // becomes "A,B" and an empty list becomes an empty string.
            StringBuilder joinedTypeString = new StringBuilder();
            foreach (MeridianReferenceTypeDisplayId type in displayReferenceTypes )
            {
                joinedTypeString.Append(type.ToString());
                joinedTypeString.Append(typeTokenSeparator);
            }
            if (joinedTypeString.Length > 0)
                joinedTypeString.Remove(joinedTypeString.Length - 1, 1);
            SetValueNode(document, linkNode, Legacy.DisplayReferenceTypesTagName, joinedTypeString.ToString());
        }

        private void mergeRWOColumn(XmlNode itemNode, XmlDocument document, RwoColumn column)
        {
            if (column == null)
                return;

            SetValueNode(document, itemNode, Legacy.RWOColumnColumnTagName, column.Name);
            SetValueNode(document, itemNode, Legacy.RWOColumnHeaderTagName, column.Header);
            // The width goes through the SetValueNode overload that matches its type.
            SetValueNode(document, itemNode, Legacy.RWOColumnWidthTagName, column.Width);
        }

        private void mergeFilter(XmlNode itemNode, XmlDocument document, FilterSettings filter)
        {
            if (filter == null)
                return;

            SetValueNode(document, itemNode, Legacy.FilterPropertyTagName, filter.MeridianProperty);
            SetValueNode(document, itemNode, Legacy.FilterObjectTypeTagName, filter.ObjectType);
            SetValueNode(document, itemNode, Legacy.FilterArgumentTagName, filter.Argument);
            SetValueNode(document, itemNode, Legacy.FilterCharacterCountTagName, filter.SignificantCharactersCount);
            SetValueNode(document, itemNode, Legacy.FilterOperatorTagName, filter.Criteria);
            SetValueNode(document, itemNode, Legacy.FilterQueryTagName, filter.LookupQuery);
            // The filter flags use the BoolEncoding.OneZero overload instead of passing explicit
            // true and false text.
            SetValueNode(document, itemNode, Legacy.FilterUseSiteIDTagName, filter.UseSiteId, BoolEncoding.OneZero);
            SetValueNode(document, itemNode, Legacy.FilterIgnoreSiteIDTagName, filter.IgnoreSiteId, BoolEncoding.OneZero);
            SetValueNode(document, itemNode, Legacy.FilterSiteSeparatorTagName, filter.SiteSeparator);
        }

        private void mergeOutputDevice(XmlNode itemNode, XmlDocument document, OutputDeviceSettings device)
        {
            if (device == null)
                return;

            SetValueNode(document, itemNode, Legacy.OutputDeviceDeviceTagName, device.Device);
            SetValueNode(document, itemNode, Legacy.OutputDeviceNameTagName, device.Name);
        }

        private void mergeOutputDriver(XmlNode itemNode, XmlDocument document, OutputDriverSettings driver)
        {
            if (driver == null)
                return;

            SetValueNode(document, itemNode, Legacy.OutputDriverExtensionsTagName, driver.FileExtensions);
            SetValueNode(document, itemNode, Legacy.OutputDriverProgIDTagName, driver.ProgramId);
            SetValueNode(document, itemNode, Legacy.OutputDriverOptionsTagName, driver.Options);
        }

        /// <summary>
        /// Each successful write updates the last-changed timestamp. The sets and document are not
        /// used here.
        /// </summary>
        protected override void OnDataWritten(BCRepository repository, IEnumerable<ApplicationLinkSet> set, XmlDocument document)
        {
            writeTimeStamp(repository);
        }
        #endregion

        /// <summary>
        /// Makes sure the last-changed property is defined in the legacy property set as a
        /// date-time property, then saves the repository's server time into it. The definition
        /// check comes first so the property exists before its value is saved.
        /// </summary>
        public void writeTimeStamp(BCRepository repository)
        {
            // The notice names the step that is running so a failure can be reported with it. If
            // getting the environment fails, the notice is still null and only the general writing
            // error wraps the exception.
            string notice = null;
            try
            {
                // The environment is disposed when the block ends, including when a step throws.
                using (BCEnvironment env = repository.Environment)
                {
                    notice = AssetManagement_Settings.ApplicationLink_LPWriter_XmlErrorOfPropertyDefinitionExistingCheck;
                    CheckAndCreatePropertyDefExisting(env, propertySetName, Legacy.LastChangedPropertyName, PropertyValueKind.DateTime);
                    notice = AssetManagement_Settings.ApplicationLink_LPWriter_ErrMsg_PropertyWritingError;
                    // The property is addressed by its full name, the set name and property name
                    // joined with a dot, and is saved with the writeable flag.
                    repository.SavePropertyValue(env, propertySetName + "." + Legacy.LastChangedPropertyName, repository.ServerTime, PropertyDefFlags.AttrDefWriteable);
                }
            }
            catch (Exception ex)
            {
                // A failure inside a named step is wrapped twice: an inner SetWriterException
                // carries the step message and an outer one carries the general writing error.
                if (!string.IsNullOrEmpty(notice))
                    ex = new SetWriterException(notice, ex);
                throw new SetWriterException(AssetManagement_Settings.Common_ASTMEWriter_ErrMsg_WritingError, ex);
            }
        }
    }
}
