// Stand-in for the host API (not the real product): looking an item of a collection up by name
// without an exception.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCCollection<T>
  {
    public bool TryGetValue(string name, out T item)
    {
      var index = IndexOf(name);
      item = index < 0 ? default(T) : Items[index];
      return index >= 0;
    }
  }
}
