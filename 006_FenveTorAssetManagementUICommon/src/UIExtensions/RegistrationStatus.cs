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
        /// The name AMMRegister uses for NotRegistered.
        /// </summary>
        Unregistered = NotRegistered,

        /// <summary>
        /// UIExtension is partially registred to DocType.
        /// </summary>
        PartiallyRegistred,

        /// <summary>
        /// The name AMMRegister uses for PartiallyRegistred.
        /// </summary>
        Dangling = PartiallyRegistred,

        /// <summary>
        /// UIExtension is resgistred to DocType.
        /// </summary>
        Registered,

        /// <summary>
        /// The name the registrars return for Registered.
        /// </summary>
        PluginRegistered = Registered
    }
}
