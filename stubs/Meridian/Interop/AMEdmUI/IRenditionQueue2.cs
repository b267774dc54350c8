// Stand-in for the host's COM interop (not the real product): a rendition queue that collects the documents of a batch.
namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public interface IRenditionQueue2 : IRenditionQueue
  {
    void BeginBatch(object services, int commitSize);
    void CommitBatch(object services);
    void RollbackBatch(object services);
  }
}
