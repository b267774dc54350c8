namespace FenveTor.Publisher.MeridianUI.Properties {
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class PublisherMeridianUIResources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal PublisherMeridianUIResources() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("FenveTor.Publisher.MeridianUI.Properties.PublisherMeridianUIResources", typeof(PublisherMeridianUIResources).Assembly);
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The packages could not be read from the publishing server..
        /// </summary>
        internal static string AccessPackagesFailed {
            get {
                return ResourceManager.GetString("AccessPackagesFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Add to Export Package....
        /// </summary>
        internal static string AddToPackageCommand_Caption {
            get {
                return ResourceManager.GetString("AddToPackageCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The services do not provide the metadata service..
        /// </summary>
        internal static string Argument_MetadataServiceNotFound {
            get {
                return ResourceManager.GetString("Argument_MetadataServiceNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Delete Masters.
        /// </summary>
        internal static string DeleteMasterCommand_Caption {
            get {
                return ResourceManager.GetString("DeleteMasterCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Import Masters.
        /// </summary>
        internal static string ImportMastersCommand_Caption {
            get {
                return ResourceManager.GetString("ImportMastersCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Import Masters for {0}.
        /// </summary>
        internal static string ImportMastersFor__Caption {
            get {
                return ResourceManager.GetString("ImportMastersFor__Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The task is not connected to a vault..
        /// </summary>
        internal static string InvalidOperation_ConnectionNotInitialized {
            get {
                return ResourceManager.GetString("InvalidOperation_ConnectionNotInitialized", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The current object is not a document that can be published..
        /// </summary>
        internal static string InvalidOperation_CurrentIsNotDocument {
            get {
                return ResourceManager.GetString("InvalidOperation_CurrentIsNotDocument", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The document '{0}' is editable and cannot be published..
        /// </summary>
        internal static string InvalidOperation_EditableDocument {
            get {
                return ResourceManager.GetString("InvalidOperation_EditableDocument", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The address of the publishing server is not configured..
        /// </summary>
        internal static string InvalidOperation_EnterpriseServerAddressNotConfigured {
            get {
                return ResourceManager.GetString("InvalidOperation_EnterpriseServerAddressNotConfigured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The publishing job '{0}' was not found..
        /// </summary>
        internal static string InvalidOperation_JobNotFound {
            get {
                return ResourceManager.GetString("InvalidOperation_JobNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The target of the publishing job was not found: {0}.
        /// </summary>
        internal static string InvalidOperation_JobTargetNotFound {
            get {
                return ResourceManager.GetString("InvalidOperation_JobTargetNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No publishing jobs with a target are configured for this vault..
        /// </summary>
        internal static string InvalidOperation_PublishingJobsNotFound {
            get {
                return ResourceManager.GetString("InvalidOperation_PublishingJobsNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No rendition job is configured..
        /// </summary>
        internal static string InvalidOperation_RenditionJobNotConfigured {
            get {
                return ResourceManager.GetString("InvalidOperation_RenditionJobNotConfigured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No job to synchronize references is configured..
        /// </summary>
        internal static string InvalidOperation_UpdateRefsJobNotConfigured {
            get {
                return ResourceManager.GetString("InvalidOperation_UpdateRefsJobNotConfigured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No job to read title block properties is configured..
        /// </summary>
        internal static string InvalidOperation_UpdateTbFromJobNotConfigured {
            get {
                return ResourceManager.GetString("InvalidOperation_UpdateTbFromJobNotConfigured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to No job to write title block properties is configured..
        /// </summary>
        internal static string InvalidOperation_UpdateTbToJobNotConfigured {
            get {
                return ResourceManager.GetString("InvalidOperation_UpdateTbToJobNotConfigured", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The document '{0}' is in the work package '{1}' and cannot be published..
        /// </summary>
        internal static string InvalidOperation_WorkAreaDocument {
            get {
                return ResourceManager.GetString("InvalidOperation_WorkAreaDocument", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The host does not provide a batch operation..
        /// </summary>
        internal static string NotSupported_BatchOperation {
            get {
                return ResourceManager.GetString("NotSupported_BatchOperation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Publish {0}.
        /// </summary>
        internal static string OpenJobDialog_Caption {
            get {
                return ResourceManager.GetString("OpenJobDialog_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Open Package in Portal.
        /// </summary>
        internal static string OpenPackageInPortalCommand_Caption {
            get {
                return ResourceManager.GetString("OpenPackageInPortalCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Open Publisher Queue.
        /// </summary>
        internal static string OpenQueueCommand_Caption {
            get {
                return ResourceManager.GetString("OpenQueueCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The publisher queue '{0}' could not be opened: {1}.
        /// </summary>
        internal static string OpenQueueFailed {
            get {
                return ResourceManager.GetString("OpenQueueFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Publish....
        /// </summary>
        internal static string PublishCommand_Caption {
            get {
                return ResourceManager.GetString("PublishCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Publish document.
        /// </summary>
        internal static string PublishDocumentPrivilege_DisplayName {
            get {
                return ResourceManager.GetString("PublishDocumentPrivilege_DisplayName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Publishing '{0}' to the server '{1}' failed: {2}.
        /// </summary>
        internal static string PublishFailed {
            get {
                return ResourceManager.GetString("PublishFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to {0:u} Registration in the publishing queue failed: {1}.
        /// </summary>
        internal static string RegistrationFailed {
            get {
                return ResourceManager.GetString("RegistrationFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Release Ownership.
        /// </summary>
        internal static string ReleaseOwnershipCommand_Caption {
            get {
                return ResourceManager.GetString("ReleaseOwnershipCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Request Ownership.
        /// </summary>
        internal static string RequestOwnershipCommand_Caption {
            get {
                return ResourceManager.GetString("RequestOwnershipCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The settings of '{0}' are not valid: {1}.
        /// </summary>
        internal static string SettingsValidationFailed {
            get {
                return ResourceManager.GetString("SettingsValidationFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Export Packages.
        /// </summary>
        internal static string ShowExportPackagesCommand_Caption {
            get {
                return ResourceManager.GetString("ShowExportPackagesCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Import Packages.
        /// </summary>
        internal static string ShowImportPackagesCommand_Caption {
            get {
                return ResourceManager.GetString("ShowImportPackagesCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Show Package.
        /// </summary>
        internal static string ShowPackageCommand_Caption {
            get {
                return ResourceManager.GetString("ShowPackageCommand_Caption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The packages '{0}' could not be shown: {1}.
        /// </summary>
        internal static string ShowPackagesFailed {
            get {
                return ResourceManager.GetString("ShowPackagesFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Publishes a document through the publishing server..
        /// </summary>
        internal static string TaskDescription {
            get {
                return ResourceManager.GetString("TaskDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The publishing server '{0}' is not available..
        /// </summary>
        internal static string Timeout_ServerNotAvailable {
            get {
                return ResourceManager.GetString("Timeout_ServerNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The user '{0}' does not have the privilege '{1}' on '{2}'..
        /// </summary>
        internal static string UnauthorizedAccess_NoPublishPrivilege {
            get {
                return ResourceManager.GetString("UnauthorizedAccess_NoPublishPrivilege", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The feedback property '{0}' could not be updated: {1}.
        /// </summary>
        internal static string UpdateFeedbackPropertyFailed {
            get {
                return ResourceManager.GetString("UpdateFeedbackPropertyFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized resource of type System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap CollapsePanel {
            get {
                object obj = ResourceManager.GetObject("CollapsePanel", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Looks up a localized resource of type System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap ExpandPanel {
            get {
                object obj = ResourceManager.GetObject("ExpandPanel", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
