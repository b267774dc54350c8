/*
 * Registers the tags UI extension for COM under a fixed GUID, handing a TagsUIExtensionComposer to
 * the base registrar.
 */
using System;
using System.Runtime.InteropServices;
using FenveTor.AssetManagement.UICommon.UIExtensions;
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.AssetManagement.UI.Tags
{
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("94BA2487-4D38-4123-A1D5-D041BD654406")]
    public class TagsUIExtension : AbstractUIBehaviorRegistrar
    {
        public TagsUIExtension() : base(new TagsUIExtensionComposer()) { }
        
        protected override string ExtensionName
        {
            get { return typeof(TagsUIExtension).Name; }
        }
        
        protected override string ExtensionClsid
        {
            // The "B" format wraps the GUID in braces, giving
            // "{94ba2487-4d38-4123-a1d5-d041bd654406}".
            get { return typeof(TagsUIExtension).GUID.ToString("B"); }
        }
    }
}
