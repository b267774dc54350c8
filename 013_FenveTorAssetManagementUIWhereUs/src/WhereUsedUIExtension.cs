/*
 * Serves as the COM-visible entry point for the where-used extension, identified by a fixed GUID.
 * It passes a new WhereUsedUIExtensionComposer to AbstractUIBehaviorRegistrar and supplies the
 * class name and CLSID that the base uses.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.UICommon.UIExtensions;
using FenveTor.AssetManagement.Settings;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.AssetManagement.Models;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    [Guid("28F7B112-B952-47C3-A17F-717B633C2E78")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComVisible(true)]
    public class WhereUsedUIExtension : AbstractUIBehaviorRegistrar
    {
        public WhereUsedUIExtension()
            : base(new WhereUsedUIExtensionComposer())
        { }

        /// <summary>
        /// short name of this extension
        /// </summary>
        protected override string ExtensionName
        {
            // Taken from the type itself, so the value is "WhereUsedUIExtension" and follows any
            // rename of the class.
            get { return typeof(WhereUsedUIExtension).Name; }
        }

        /// <summary>
        /// CLSID of UIExtension
        /// </summary>
        protected override string ExtensionClsid
        {
            // The "B" format puts the GUID attribute in lowercase inside braces, e.g.
            // "{28f7b112-b952-47c3-a17f-717b633c2e78}".
            get { return typeof(WhereUsedUIExtension).GUID.ToString("B"); }
        }
    }
}
