/*
 * Holds one pending publishing batch and keeps it as XML text in an argument of the host's batch
 * operation service, under a batch name. Load finds that service through GetBatchOperation, reads
 * the string stored under the given key and deserializes it. Save serializes the current object,
 * and DoSave writes it back under the Name property, so a saved batch is found again only by
 * loading with a key equal to its Name. Reset empties Documents and stores null under Name. Each
 * BCServiceProvider overload unwraps to DAMServiceProvider and delegates to the matching overload.
 */
namespace FenveTor.Publisher.MeridianUI {
    #region using directives

    using System;
    using System.Collections.ObjectModel;
    using System.IO;
    using System.Xml.Serialization;

    using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
    using FenveTor.InnoCielo.Interop.AMAutoSO;
    using FenveTor.InnoCielo.Interop.AMUI;
    using FenveTor.InnoCielo.Meridian;
    using FenveTor.InnoCielo.Meridian.Client;

    using BCPublisher = FenveTor.EnterpriseService.Contracts;

    #endregion using directives

    /// <summary>
    /// XmlSerializer needs the public parameterless constructor and public setters. When
    /// deserializing, it runs that constructor first, so Started and Name hold the constructor's
    /// values until XML elements overwrite them.
    /// </summary>
    [Serializable]
    public sealed class Batch {

        /// <summary>
        /// Name given to batches built with the parameterless constructor, which is also the one
        /// XmlSerializer calls.
        /// </summary>
        private const string DefaultName = "BCPublisher.Batch";
        #region Construction

        public Batch()
            : this(DefaultName) {
        }
        public Batch(string name) {
            // An empty name is rejected with the same ArgumentNullException as null, because Name
            // becomes the storage key in DoSave.
            if (string.IsNullOrEmpty(name)) {
                throw new ArgumentNullException("name");
            }
            Documents = new Collection<BatchDocument>();
            Started = DateTime.UtcNow;
            Name = name;
        }
        #endregion Construction
        #region Properties

        public string Name { get; set; }

        public DateTime? Started { get; set; }

        public string VaultDataStoreName { get; set; }

        public string VaultAddress { get; set; }

        public string JobId { get; set; }

        public string UserName { get; set; }

        public bool? PreventDuplicate { get; set; }
        public bool? ContinueOnDuplicate { get; set; }
        public string FeedbackProperty { get; set; }

        public bool UpdateRendition { get; set; }
        public Collection<BatchDocument> Documents { get; set; }

        /// <summary>
        /// Stays 0 unless set; RenditionQueue.BeginBatch copies the caller's commit size here
        /// before saving.
        /// </summary>
        public int CommitSize { get; set; }

        #endregion Properties

        #region Internal methods

        internal static Batch Load(
            BCServiceProvider services,
            string name,
            bool throwIfNotSupported = false) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            return Load(
                FenveTor.InnoCielo.Meridian.Utils.QueryInterface<DAMServiceProvider>(services.UnderlyingObject),
                name,
                throwIfNotSupported);
        }

        internal static Batch Load(
            DAMServiceProvider services,
            string name,
            bool throwIfNotSupported = false) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            var operation = GetBatchOperation(services);
            // Only a caller passing throwIfNotSupported gets an exception; by default a host
            // without the batch service returns null, the same result as an empty slot.
            if (operation == null && throwIfNotSupported) {
                throw new NotSupportedException(
                    FenveTor.Publisher.MeridianUI.Properties.PublisherMeridianUIResources.NotSupported_BatchOperation);
            }
            if (operation == null) {
                return null;
            }
            // Convert.ToString turns a null argument into an empty string, so a key that was never
            // saved, or was cleared by Reset, also returns null below.
            var xml = Convert.ToString(operation.Argument[name]);
            if (string.IsNullOrEmpty(xml)) {
                return null;
            }
            var reader = new StringReader(xml);
            var serializer = new XmlSerializer(typeof(Batch));
            // A malformed stored string is not caught here, so the XmlSerializer exception reaches
            // the caller.
            return (Batch)(serializer.Deserialize(reader));
        }

        internal void Save(DAMServiceProvider services) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            using (var writer = new StringWriter()) {

                var serializer = new XmlSerializer(typeof(Batch));
                var namespaces = new XmlSerializerNamespaces();
                // Mapping the empty prefix to the empty namespace stops XmlSerializer from adding
                // its default xsi and xsd declarations to the root element.
                namespaces.Add(string.Empty, string.Empty);
                serializer.Serialize(
                    writer,
                    this,
                    namespaces); //// The namespaces should be turn off on other way ressult blank lines on xml
                var value = writer.ToString();
                // DoSave is called without throwIfNotSupported, so on a host lacking the batch
                // service Save returns without storing anything.
                DoSave(services, value);
            }
        }

        internal void Save(BCServiceProvider services) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            Save(
                FenveTor.InnoCielo.Meridian.Utils.QueryInterface<DAMServiceProvider>(services.UnderlyingObject));
        }

        internal void Reset(DAMServiceProvider services) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            Documents.Clear();
            // Storing null under Name makes a later Load with the same key return null.
            DoSave(services, null);
        }

        internal void Reset(BCServiceProvider services) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            Reset(
                FenveTor.InnoCielo.Meridian.Utils.QueryInterface<DAMServiceProvider>(services.UnderlyingObject));
        }

        #endregion Internal methods

        #region Private methods

        private void DoSave(DAMServiceProvider services, string value, bool throwIfNotSupported = false) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            var operation = GetBatchOperation(services);
            if (operation == null && throwIfNotSupported) {
                throw new NotSupportedException(
                    FenveTor.Publisher.MeridianUI.Properties.PublisherMeridianUIResources.NotSupported_BatchOperation);
            }
            if (operation == null) {
                return;
            }
            // set_Argument takes its value by reference, so the string is first placed in an
            // object variable.
            var objValue = (object)value;
            operation.set_Argument(Name, ref objValue);
        }


        /// <summary>
        /// Returns null instead of throwing when the provider does not offer IASBatchOperation, and
        /// leaves each caller to decide whether that is an error.
        /// </summary>
        private static IASBatchOperation GetBatchOperation(DAMServiceProvider services) {
            if (services == null) {
                throw new ArgumentNullException("services");
            }
            object obj;
            if (!Utils.TryGetService(
                    services,
                    typeof(IASBatchOperation).GUID,
                    out obj)) {
                return null;
            }
            return FenveTor.InnoCielo.Meridian.Utils.QueryInterface<IASBatchOperation>(obj);
        }

        #endregion Private methods
    }
}
