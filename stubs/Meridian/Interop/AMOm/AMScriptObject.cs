// Stand-in for the host's COM object model (not the real product): the metadata (script) service.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface AMScriptObject
  {
    void SetContext(object context, int parentWindow, object services);
    void LoadMetaData();
    void Close();
    object MetaData { get; }
  }
}
