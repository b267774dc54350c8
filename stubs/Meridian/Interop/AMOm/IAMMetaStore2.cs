// Stand-in for the host's COM interop (not the real product): the vault's meta-store.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMMetaStore2 : IAMMetaStore
  {
    /// <summary>Adds a UI extension of that name to the vault and returns it.</summary>
    AMComRef StandardBehavior(string name);
  }
}
