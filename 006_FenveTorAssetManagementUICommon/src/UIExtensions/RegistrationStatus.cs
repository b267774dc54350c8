namespace FenveTor.AssetManagement.UICommon.UIExtensions
{
    /// <summary>
    /// Describes how far a UI extension is attached to document types. PartiallyRegistred means it
    /// is attached to some but not all types, and is spelled as it stands.
    /// </summary>
    public enum RegistrationStatus
    {
        /// <summary>
        /// UIExtension is not registred to DocType.
        /// </summary>
        NotRegistered,

        /// <summary>
        /// UIExtension is partially registred to DocType.
        /// </summary>
        PartiallyRegistred,

        /// <summary>
        /// UIExtension is resgistred to DocType.
        /// </summary>
        Registered
    }
}
