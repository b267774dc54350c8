// Stand-in for the host API (not the real product): an object of a repository.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public interface BCRepositoryObject
  {
    BCRepository Repository { get; }
  }
}
