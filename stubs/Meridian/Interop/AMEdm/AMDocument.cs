// Stand-in for the host's COM object model (not the real product): a vault document with its attributes and references.
using System;
namespace FenveTor.InnoCielo.Interop.AMEdm
{
  public interface AMDocument : IAMDocument
  {
    string ID { get; }
    DateTime Modified { set; }
    string ModifiedBy { set; }
    string ImportedFrom { set; }
    void SaveProperties(AMPropertyCollection properties);
    AMTableViewCollection OutgoingDocRefs(AMDocRefType refType, bool recursive);
    void DeleteOutGoingDocRefWithID(string id);
    AMDocRef NewDocRef(ref object target, AMDocRefType refType);
  }
}
