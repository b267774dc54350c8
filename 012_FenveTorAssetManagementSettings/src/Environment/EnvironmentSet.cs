/*
 * Bundles the five setting groups into one object whose IsEmpty is true only when every group
 * reports empty.
 */
namespace FenveTor.AssetManagement.Settings.Environment
{
    public class EnvironmentSet
    {
        // Each type of sets have a corresponding member of this class 
        public TagSet tagSet { get; set; }
        public DocumentSet documentSet { get; set; }
        public ReferenceSet referenceSet { get; set; }
        public OtherSet otherSet { get; set; }
        public TextSearchSet textsearchSet { get; set; }

        public EnvironmentSet() { } 
        public EnvironmentSet(TagSet tagSet, DocumentSet documentSet, ReferenceSet referenceSet, OtherSet otherSet, TextSearchSet tsSet) : this()
        {
            this.tagSet = tagSet;
            this.documentSet = documentSet;
            this.referenceSet = referenceSet;
            this.otherSet = otherSet;
            this.textsearchSet = tsSet;
        }
        /// <summary>
        /// Copies the five group references, not the groups, so the copy and source share each
        /// group object and a change to a member of one shows in the other.
        /// </summary>
        public EnvironmentSet(EnvironmentSet source)
            : this(
                  source.tagSet, 
                  source.documentSet, 
                  source.referenceSet, 
                  source.otherSet,
                  source.textsearchSet) { }
        /// <summary>
        /// Needs all five groups non-null, and the default constructor leaves them null; the
        /// &amp;&amp; chain stops at the first group that is not empty.
        /// </summary>
        public bool IsEmpty { get {
            return tagSet.IsEmpty && documentSet.IsEmpty && referenceSet.IsEmpty && otherSet.IsEmpty && textsearchSet.IsEmpty;
        } }
    }
}
