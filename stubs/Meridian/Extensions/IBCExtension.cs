// Stand-in for the host API (not the real product): an extension's composer as its sink holds it.
using FenveTor.InnoCielo.Meridian.Design;

namespace FenveTor.InnoCielo.Meridian.Extensions
{
  public interface IBCExtension
  {
    /// <summary>The composer itself, whose events the host raises.</summary>
    BCExtension Composer { get; }
  }
}
