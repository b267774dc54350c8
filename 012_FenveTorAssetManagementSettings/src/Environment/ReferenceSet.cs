/*
 * Holds the reference-type setting plus two nullable flags, where null means unset rather than
 * false.
 */
namespace FenveTor.AssetManagement.Settings.Environment
{
    // PropertySet PGS/DMSREF
    public class ReferenceSet
    {
        public Common.MeridianReferenceTypeId referenceType { get; set; }
        public bool? refenceIsIncomingForDocument { get; set; }
        public bool? tag2TagReferencesAreVisible { get; set; }

        public ReferenceSet() { }
        /// <summary>
        /// The parameter incomingRefenceForDocument fills refenceIsIncomingForDocument and
        /// tag2TagReferencesAreEnabled fills tag2TagReferencesAreVisible; the copy constructor
        /// relies on this positional order.
        /// </summary>
        public ReferenceSet(Common.MeridianReferenceTypeId referenceType, bool? incomingRefenceForDocument, bool? tag2TagReferencesAreEnabled)
        {
            this.referenceType = referenceType;
            this.refenceIsIncomingForDocument = incomingRefenceForDocument;
            this.tag2TagReferencesAreVisible = tag2TagReferencesAreEnabled;
        }
        public ReferenceSet(ReferenceSet source)
            : this(
                  source.referenceType, 
                  source.refenceIsIncomingForDocument, 
                  source.tag2TagReferencesAreVisible) { }

        /// <summary>
        /// A flag set to false still makes the set non-empty; only all three null gives true.
        /// </summary>
        public bool IsEmpty { get {
            return referenceType == null && refenceIsIncomingForDocument == null && tag2TagReferencesAreVisible == null;
        } }
    }
}
