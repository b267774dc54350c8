// Stand-in for the host API (not the real product): how a property definition takes effect.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum PropertyEffectivityKind
  {
    Constant,
    ObjectProperty,
    SingleValued = Constant,
    Used = ObjectProperty,
    pdfInclusive = 2,
    RuntimeOnce = 3,
  }
}
