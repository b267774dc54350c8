// Stand-in for the host API (not the real product): traces the COM objects handed out.
namespace FenveTor.InnoCielo.Meridian
{
  public interface IComTracer
  {
  }
}
