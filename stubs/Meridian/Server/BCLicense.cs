// Stand-in for the host API (not the real product): a claimed licence (the stand-in never grants one).
namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCLicense : BCObject
  {
    internal BCLicense(BCRepository repository) : base(repository) { }
  }
}
