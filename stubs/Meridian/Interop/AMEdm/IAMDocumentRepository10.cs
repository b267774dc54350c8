// Stand-in for the host's COM interop (not the real product): the vault: its server and the user it is open for.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentRepository10 : IAMDocumentRepository
  {
    IAMServer AMServer { get; }
    string User { get; }
  }
}
