// Stand-in for the host API (not the real product): a folder type of the vault.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCFolderType : BCObject
  {
    internal readonly VaultType Data;

    public BCFolderType(BCRepository repository, VaultType data) : base(repository) { Data = data; }

    public string ID => Data.Id ?? Data.Name;
    public string Name => Data.Name;
    public string DisplayName => Data.DisplayName ?? Data.Name;

    /// <summary>The type's own object, which the extension helpers reach by reflection.</summary>
    internal Interop.AMEdm.IAMFolderType TheFolderType => new Interop.AMEdm.AMEdmType(Repository.Vault, Interop.AMEdm.AMEdmType.FolderType, ID);
  }
}
