// Stand-in for the host's COM object model (not the real product): the metadata (script) service. The
// stand-in vault holds no metadata scripts, so loading finds none and every hook leaves the update as it is.
using System;

namespace FenveTor.InnoCielo.Interop.AMOm
{
  public class AMScriptObjectClass : AMScriptObject, IAMDocCADLinkEvents
  {
    object context;

    public void SetContext(object context, int parentWindow, object services)
    {
      this.context = context;
    }

    public void LoadMetaData()
    {
    }

    public void Close()
    {
      context = null;
    }

    public object MetaData
    {
      get { throw new NotSupportedException("The stand-in vault has no metadata tables."); }
    }

    public void InitializeUpdateReferences(bool silent) { }
    public void BeforeUpdateReferences(bool silent) { }
    public void OnUpdateReference(string path, bool exists, bool silent) { }
    public void AfterUpdateReferences(bool silent) { }
    public void TerminateUpdateReferences(bool silent) { }
    public void InitializeUpdateProperties(bool silent) { }
    public void BeforeUpdateProperties(bool silent) { }
    public void AfterReadProperty(string name, ref object value) { }
    public void AfterUpdateProperties(bool silent) { }
    public void TerminateUpdateProperties(bool silent) { }
  }
}
