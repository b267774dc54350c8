namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    using System.Runtime.InteropServices;

    using FenveTor.AssetManagement.UICommon.UIExtensions;

    /// <summary>
    /// Dynamic ActiveX for UI.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("5b5c6605-465b-4861-966b-a2fc34a934f3")]
    public class Tags4TagUIExtension : AbstractUIBehaviorRegistrar
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Tags4TagUIExtension"/> class.
        /// </summary>
        public Tags4TagUIExtension()
            : base(new Tags4TagUIExtensionComposer())
        {
        }

        /// <summary>
        /// Gets extension name.
        /// </summary>
        protected override string ExtensionName => this.GetType().Name;

        /// <summary>
        /// Gets extension GUID in form {FF2A5A12-7BE7-470B-9EE7-84A9D81B2B9F}.
        /// </summary>
        protected override string ExtensionClsid => this.GetType().GUID.ToString("B");
    }
}
