// Stand-in for the host's COM interop (not the real product): the vault's meta-store.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMMetaStore
  {
    /// <summary>Throws KeyNotFoundException when no UI extension has that name.</summary>
    AMComRef GetUIExtensionWithName(string name);
  }
}
