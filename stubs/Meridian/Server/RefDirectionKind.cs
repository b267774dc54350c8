// Stand-in for the host API (not the real product): the direction of references a search query follows.
namespace FenveTor.InnoCielo.Meridian.Server
{
  public enum RefDirectionKind
  {
    Incoming,
    rdkIncomingReference = Incoming,
    rdkIn = Incoming,
    Outgoing,
    rdkOutgoingReference = Outgoing,
    rdkOut = Outgoing,
  }
}
