namespace FenveTor.AssetManagement.Common
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class AssetManagement_Common {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal AssetManagement_Common() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("FenveTor.AssetManagement.Common.AssetManagement.Common", typeof(AssetManagement_Common).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string ExcelReporter_ErrorMsg_CannotCreateSheet {
            get {
                return ResourceManager.GetString("ExcelReporter_ErrorMsg_CannotCreateSheet", resourceCulture);
            }
        }
        
        internal static string ExcelReporter_ErrorMsg_CannotCreateWorkbook {
            get {
                return ResourceManager.GetString("ExcelReporter_ErrorMsg_CannotCreateWorkbook", resourceCulture);
            }
        }
        
        internal static string ExcelReporter_ErrorMsg_CannotStartExcel {
            get {
                return ResourceManager.GetString("ExcelReporter_ErrorMsg_CannotStartExcel", resourceCulture);
            }
        }
        
        internal static string ExcelReporter_ErrorMsg_SendingReportToExcelFailed {
            get {
                return ResourceManager.GetString("ExcelReporter_ErrorMsg_SendingReportToExcelFailed", resourceCulture);
            }
        }
    }
}
