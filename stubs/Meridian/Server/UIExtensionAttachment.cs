// Stand-in for the host API (not the real product): the kinds of place a UI extension is attached to.
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  internal static class UIExtensionAttachment
  {
    public const string Class = "Class";
    public const string DocumentType = "DocumentType";
    public const string FolderType = "FolderType";

    /// <summary>Detaches every extension of that name from one place.</summary>
    public static void Remove(Vault vault, string extensionName, string kind, string target)
    {
      foreach (var extension in vault.UIExtensions.Where(x => string.Equals(x.Name, extensionName, StringComparison.OrdinalIgnoreCase)))
      {
        extension.AttachedTo.RemoveAll(a => a.Kind == kind && string.Equals(a.Target, target, StringComparison.OrdinalIgnoreCase));
      }
    }
  }
}
