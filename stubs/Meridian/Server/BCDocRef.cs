// Stand-in for the host API (not the real product): a reference from one document to another.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocRef : BCObject
  {
    internal readonly VaultReference Data;

    public BCDocRef(BCRepository repository, VaultReference data) : base(repository) { Data = data; }

    public string ID => Data.Id;

    public string DisplayName
    {
      get { return Data.Name; }
      set { Data.Name = value; }
    }

    /// <summary>Columns: id, type, name, source name, path and id, destination name, path and id.</summary>
    internal object[] Row()
    {
      var source = (BCFSObject)Repository.GetFSObject(Data.Source);
      var destination = (BCFSObject)Repository.GetFSObject(Data.Destination);
      return new object[] { Data.Id, Data.Type, Data.Name, source.Name, source.Path, source.ID, destination.Name, destination.Path, destination.ID };
    }
  }
}
