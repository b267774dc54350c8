/*
 * Publisher connection and job settings, stored as XML in the named metadata property
 * BCPublisherOptions2. Load reads that property and deserializes it, returning a
 * default-constructed instance when the property is missing or cannot be parsed. Save serializes
 * without namespace declarations and writes back under the same name. The password is kept
 * encrypted in UserPassword, and internal code reads and writes it in plain form through
 * UnsafeUserPassword.
 */
namespace FenveTor.Publisher.MeridianUI {

    #region using directives

    using System;
    using System.IO;
    using System.Net.NetworkInformation;
    using System.Xml.Serialization;
    using System.Security.Cryptography;

    using FenveTor.EnterpriseService.Contracts;
    using FenveTor.InnoCielo.Interop.AMAutoEx;
    using FenveTor.InnoCielo.Meridian;

    using FenveTor.InnoCielo.Meridian.Scripting;

    #endregion using directives

    [Serializable]
    public class Settings {

        #region Construction
        /// <summary>
        /// Deserialization also runs this constructor, so elements missing from stored XML keep
        /// these defaults.
        /// </summary>
        public Settings()
        {
            var properties = IPGlobalProperties.GetIPGlobalProperties();
            ServerAddress =
                !string.IsNullOrEmpty(properties.DomainName)
                    ? string.Format("http://{0}.{1}/BCEnterprise", properties.HostName, properties.DomainName)
                    : string.Format("http://{0}/BCEnterprise", properties.HostName);
            // PreventDuplicate is the only bool that defaults to true.
            PreventDuplicate = true;

        }
        #endregion Construction

        /// <summary>
        /// Load and Save both use this key, so changing it makes existing stored settings
        /// unreachable and Load falls back to defaults.
        /// </summary>
        private const string MetaPropertyName = "BCPublisherOptions2";

        #region Properties
        /// <summary>
        /// Gets or sets the Publisher service address.
        /// </summary>
        public string ServerAddress { get; set; }

        /// <summary>
        /// Gets or sets the user name for communications with Publisher
        /// </summary>
        public string UserName { get; set; }

        /// <summary>
        /// Gets or sets the user password for communications with Publisher
        /// </summary>
        public string UserPassword { get; set; }

        /// <summary>
        /// Gets or sets the name of the Publisher job that will be used to
        /// generate the rendition on PublishDocument.
        /// </summary>
        public string RenditionJob { get; set; }

        public bool SyncRenditionLookups { get; set; }

        public bool PreventDuplicate { get; set; }
        public bool FailOnDuplicate { get; set; }

        public string UpdateToDocJob { get; set; }
        public string UpdateFromDocJob { get; set; }
        public string UpdateRefsJob { get; set; }
        /// <summary>
        /// Excluded from XML, so only the encrypted UserPassword value is written by Save.
        /// </summary>
        [XmlIgnore]
        internal string UnsafeUserPassword {
            get {
                try {
                    return CryptoUtil.Decrypt(UserPassword);
                } catch (CryptographicException) {
                    return string.Empty;
                }
            }
            set {
                UserPassword = CryptoUtil.Encrypt(value);
            }
        }

        #endregion Properties

        #region Public methods

        public static Settings Load(IAEMetaData2 amMetadata) {
            if (amMetadata == null) {
                throw new ArgumentNullException("amMetadata");
            }
            var value = amMetadata.NamedProperty[MetaPropertyName];
            var settings = new Settings();
            // A missing property returns the freshly built defaults, including the derived
            // ServerAddress.
            if (value == null) {
                return settings;
            }
            try {
                var reader = new StringReader(value.ToString());
                var serializer = new XmlSerializer(typeof(Settings));
                return (Settings)(serializer.Deserialize(reader));
            } catch {
                return settings;
            }
        }

        public static Settings Load(BCSMetadata metadata) {
            if (metadata == null) {
                throw new ArgumentNullException("metadata");
            }
            return Load(
                FenveTor.InnoCielo.Meridian.Utils.QueryInterface<IAEMetaData2>(
                    FenveTor.InnoCielo.Meridian.Utils.QueryInterface<FenveTor.InnoCielo.Interop.AMEdmUI.IAMMetaDataService>(metadata.UnderlyingObject).MetaData));
        }

        public void Save(BCSMetadata metadata) {
            if (metadata == null) {
                throw new ArgumentNullException("metadata");
            }
            using (var writer = new StringWriter()) {
                var serializer = new XmlSerializer(typeof(Settings));
                var namespaces = new XmlSerializerNamespaces();
                namespaces.Add(string.Empty, string.Empty);
                serializer.Serialize(
                    writer,
                    this,
                    namespaces); //// The namespaces should be turn off on other way ressult blank lines on xml
                // The key matches the one read through IAEMetaData2.NamedProperty in Load.
                metadata.NamedProperties[MetaPropertyName] = writer.ToString();
            }
        }

        #endregion Public methods
    }
}
