// Stand-in for the host's COM object model (not the real product): document workflow states.
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public enum DWF_STATES { DWF_STATE_ATTRIBUTE_NEW, DWF_STATE_ATTRIBUTE_INWORK, DWF_STATE_ATTRIBUTE_RELEASED }
}
