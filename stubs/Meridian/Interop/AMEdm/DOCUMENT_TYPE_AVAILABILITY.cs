// Stand-in for the host's COM object model (not the real product): where a document type may be used; the stand-in's types have the default (0).
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public enum DOCUMENT_TYPE_AVAILABILITY { DOCTYPE_AVAILABLE_ALWAYS = 1 }
}
