// Stand-in for the host's COM object model (not the real product): the host's property and compare dialogs,
// which the stand-in does not have.
using System;

namespace FenveTor.InnoCielo.Interop.AMEdmUI
{
  public class AMEdmComDlgClass
  {
    public void Properties(object document, int parentWindow, object services, int flags)
    {
      throw new NotSupportedException("Not in the stand-in: the properties dialog.");
    }

    public void Compare(int parentWindow, ref object document, ref object fileName, object services, int flags)
    {
      throw new NotSupportedException("Not in the stand-in: the compare dialog.");
    }
  }
}
