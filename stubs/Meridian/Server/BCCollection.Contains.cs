// Stand-in for the host API (not the real product): whether a collection holds an item of that name.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCCollection<T>
  {
    public bool Contains(string name) => IndexOf(name) >= 0;
  }
}
