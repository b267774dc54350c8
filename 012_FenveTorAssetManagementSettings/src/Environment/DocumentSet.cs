/*
 * Holds one group of optional document settings, each left null when unset, so a caller can tell a
 * missing setting from one that is set. The copy constructor routes through the full constructor,
 * and IsEmpty reports whether any member has a value.
 */
namespace FenveTor.AssetManagement.Settings.Environment
{
    // DMS/DMSREF propertyset
    public class DocumentSet
    {
        public Common.MeridianDocumentTypeId refPlaceholderDocumentType { get; set; }
        public Common.MeridianPropertyId idProperty { get; set; }
        public Common.MeridianPropertyId descriptionProperty { get; set; }
        public Common.MeridianPropertyId description2Property { get; set; }
        public bool? globalSearchScope { get; set; }
        public Common.MeridianNavigationViewDisplayId templateView { get; set; }

        public DocumentSet() { }
        public DocumentSet(Common.MeridianDocumentTypeId refPlaceholderDocumentType, Common.MeridianPropertyId idProperty, Common.MeridianPropertyId descriptionProperty, Common.MeridianPropertyId description2Property, bool? globalSearchScope, Common.MeridianNavigationViewDisplayId templateView)
        {
            this.refPlaceholderDocumentType = refPlaceholderDocumentType;
            this.idProperty = idProperty;
            this.descriptionProperty = descriptionProperty;
            this.description2Property = description2Property;
            this.globalSearchScope = globalSearchScope;
            this.templateView = templateView;
        }
        /// <summary>
        /// Copies each member from source through the full constructor; source must not be null, or
        /// reading its first member throws NullReferenceException.
        /// </summary>
        public DocumentSet(DocumentSet source)
            : this(
                  source.refPlaceholderDocumentType, 
                  source.idProperty, 
                  source.descriptionProperty,
                  source.description2Property,
                  source.globalSearchScope, 
                  source.templateView) { }
        /// <summary>
        /// True only when all six members are null; a globalSearchScope of false counts as a value,
        /// so a set holding just false is not empty.
        /// </summary>
        public bool IsEmpty { get {
            return refPlaceholderDocumentType == null && idProperty == null && descriptionProperty == null && description2Property == null && globalSearchScope == null && templateView == null;
        } }
    }
}
