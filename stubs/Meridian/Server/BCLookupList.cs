// Stand-in for the host API (not the real product): a lookup list of the vault and its values.
using System.Collections.Generic;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCLookupList : BCObject
  {
    internal readonly VaultLookupList Data;

    internal BCLookupList(BCRepository repository, VaultLookupList data) : base(repository)
    {
      Data = data;
    }

    public string Name => Data.Name;

    public string DisplayName
    {
      get { return Data.DisplayName ?? Data.Name; }
      set { Data.DisplayName = value; }
    }

    public IList<string> Values => Data.Values.AsReadOnly();

    public void ClearLookupList() => Data.Values.Clear();

    public void AddValue(string value) => Data.Values.Add(value);
  }
}
