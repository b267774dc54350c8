// Stand-in for the host API (not the real product): attaching an extension to the work package template
// (work area) class.
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtension
  {
    public static void AddExtensionToWPTemplate(BCEnvironment environment, BCComRef extension, BCWorkPackageTemplate template)
    {
      extension.Attach("WPTemplate", template.Name);
    }
  }
}
