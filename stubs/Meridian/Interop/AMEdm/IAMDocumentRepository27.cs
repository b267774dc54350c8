// Stand-in for the host's COM interop (not the real product): the vault: the explorer repository the publishing server shows it as.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface IAMDocumentRepository27 : IAMDocumentRepository10
  {
    string AssociatedExplorerRepositoryName { get; }
  }
}
