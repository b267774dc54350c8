/*
 * Holds the tag-related settings: a document type, four property ids, two nullable flags and a
 * template view, each null when unset. The copy constructor and IsEmpty both cover those eight
 * members, while ObjectCategoryProperty sits outside them.
 */
namespace FenveTor.AssetManagement.Settings.Environment
{
    // Tags propertyset
    public class TagSet
    {
        public Common.MeridianDocumentTypeId documentType { get; set; }
        public Common.MeridianPropertyId idProperty { get; set; }
        public Common.MeridianPropertyId descriptionProperty { get; set; }
        public Common.MeridianPropertyId applicationProperty { get; set; }
        public Common.MeridianPropertyId objectIndicationProperty { get; set; }
        public bool? globalSearchScope { get; set; }
        public bool? newTagsFolderIsSelectable { get; set; }
        public Common.MeridianNavigationViewDisplayId templateView { get; set; }
        /// <summary>
        /// The property that holds an object's category; no stored setting holds it yet, so it stays null.
        /// </summary>
        public Common.MeridianPropertyId ObjectCategoryProperty { get; set; }

        public TagSet() { }
        /// <summary>
        /// Arguments are positional and several share the type MeridianPropertyId, so swapping
        /// idProperty, descriptionProperty, applicationProperty or objectIndicationProperty at a
        /// call site compiles but stores them in the wrong members.
        /// </summary>
        public TagSet(Common.MeridianDocumentTypeId documentType, Common.MeridianPropertyId idProperty, Common.MeridianPropertyId descriptionProperty, Common.MeridianPropertyId applicationProperty, Common.MeridianPropertyId objectIndicationProperty, bool? globalSearchScope, bool? newTagsFolderIsSelectable, Common.MeridianNavigationViewDisplayId templateView)
        {
            this.documentType = documentType;
            this.idProperty = idProperty;
            this.descriptionProperty = descriptionProperty;
            this.applicationProperty = applicationProperty;
            this.objectIndicationProperty = objectIndicationProperty;
            this.globalSearchScope = globalSearchScope;
            this.newTagsFolderIsSelectable = newTagsFolderIsSelectable;
            this.templateView = templateView;
        }
        public TagSet(TagSet source)
            : this(
                  source.documentType, 
                  source.idProperty, 
                  source.descriptionProperty, 
                  source.applicationProperty, 
                  source.objectIndicationProperty, 
                  source.globalSearchScope, 
                  source.newTagsFolderIsSelectable,
                  source.templateView) { }
        /// <summary>
        /// Example: newTagsFolderIsSelectable set to false with everything else null gives false,
        /// because false is a value, not null.
        /// </summary>
        public bool IsEmpty { get {
            return documentType == null && idProperty == null && descriptionProperty == null && applicationProperty == null && objectIndicationProperty == null && globalSearchScope == null && newTagsFolderIsSelectable == null && templateView == null;
        } }
    }
}
