namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Tag order information for creating Tags.
    /// </summary>
    public struct TagInfo
    {
        /// <summary>
        /// Identifier for the new tag document, passed to ITagFactory.CreateTag.
        /// </summary>
        public string Id;
        /// <summary>
        /// Tag type paired with Id when the factory creates the tag.
        /// </summary>
        public string Type;
    }
}
