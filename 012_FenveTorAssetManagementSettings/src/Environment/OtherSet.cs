/*
 * Keeps two optional settings, a status property id and a report document type id, either of which
 * may be null.
 */
namespace FenveTor.AssetManagement.Settings.Environment
{
    // For optional property settings are grouped in this class
    public class OtherSet
    {
        public Common.MeridianPropertyId statusMaintenanceProperty { get; set; }
        public Common.MeridianDocumentTypeId tagSyncReportDocumentType { get; set; }

        public OtherSet() { }
        public OtherSet(Common.MeridianPropertyId statusMaintenanceProperty, Common.MeridianDocumentTypeId tagSyncReportDocumentType)
        {
            this.statusMaintenanceProperty = statusMaintenanceProperty;
            this.tagSyncReportDocumentType = tagSyncReportDocumentType;
        }
        /// <summary>
        /// Source must not be null; its two ids are passed on to the two-argument constructor.
        /// </summary>
        public OtherSet(OtherSet source) : this(source.statusMaintenanceProperty, source.tagSyncReportDocumentType) { }
        /// <summary>
        /// True only when both ids are null.
        /// </summary>
        public bool IsEmpty { get { return statusMaintenanceProperty == null && tagSyncReportDocumentType == null; } }
    }
}
