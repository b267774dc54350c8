// Stand-in for the host's COM object model (not the real product): the metadata service hooks around property and reference updates.
namespace FenveTor.InnoCielo.Interop.AMOm
{
  public interface IAMDocCADLinkEvents
  {
    void InitializeUpdateReferences(bool silent);
    void BeforeUpdateReferences(bool silent);
    void OnUpdateReference(string path, bool exists, bool silent);
    void AfterUpdateReferences(bool silent);
    void TerminateUpdateReferences(bool silent);
    void InitializeUpdateProperties(bool silent);
    void BeforeUpdateProperties(bool silent);
    void AfterReadProperty(string name, ref object value);
    void AfterUpdateProperties(bool silent);
    void TerminateUpdateProperties(bool silent);
  }
}
