// Stand-in for the host's COM object model (not the real product): the UI object of a document. The stand-in
// vault keeps no file contents, so it loads none.
using System;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMDocumentUIClass : AMDocumentUI, IAMEdmUIPersist, IAMUIStorage
  {
    public void Init(object target, object services)
    {
    }

    public void LoadFromFile(string fileName, object reserved)
    {
      throw new NotSupportedException("The stand-in vault keeps no file contents.");
    }
  }
}
