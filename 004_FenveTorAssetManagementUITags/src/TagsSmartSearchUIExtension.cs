/*
 * A COM-visible registrar hands a new TagsSmartSearchUIExtensionComposer to
 * AbstractUIBehaviorRegistrar. It identifies the extension by its type name and by the Guid
 * attribute on the class.
 */
using System;
using System.Runtime.InteropServices;
using FenveTor.AssetManagement.UICommon.UIExtensions;

namespace FenveTor.AssetManagement.UI.Tags {
    /// <summary>
    /// 注册标签智能搜索UIExtension的COM类。
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("55C06C60-BAA1-4783-813B-92FCBE323D9A")]
    public class TagsSmartSearchUIExtension : AbstractUIBehaviorRegistrar {
        /// <summary>
        /// 提供默认构造。
        /// </summary>
        public TagsSmartSearchUIExtension()
            : base(new TagsSmartSearchUIExtensionComposer()) {
        }

        /// <summary>
        /// 扩展名称
        /// </summary>
        protected override string ExtensionName {
            get { return typeof(TagsSmartSearchUIExtension).Name; }
        }


        /// <summary>
        /// 扩展类标识
        /// </summary>
        protected override string ExtensionClsid {
            // The "B" format gives the GUID in braces with hyphens, in lowercase hex.
            get { return typeof(TagsSmartSearchUIExtension).GUID.ToString("B"); }
        }
    }
}
