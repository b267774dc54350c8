// Stand-in for the host API (not the real product): a document's COM object (AMDocument), handed out
// through the API's proxy. The stand-in document is its own COM object; the members of the COM object
// model go to that model's document over the same vault data.
using System;
using FenveTor.InnoCielo.Interop.AMEdm;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCDocument : AMDocument
  {
    public new object UnderlyingObject => new ComInterceptor(this, typeof(AMDocument)).GetTransparentProxy();

    AMDocument Com => new AMDocumentObject(new AMDocumentRepositoryClass(Repository.Vault), Data);

    string IAMFSObject.DisplayName { get => Com.DisplayName; set => Com.DisplayName = value; }
    bool IAMFSObject.IsFolder => false;
    IAMFolder IAMFSObject.ParentFolder => Com.ParentFolder;
    AMPropertyCollection IAMDocument.LoadProperties(string propertySet) => Com.LoadProperties(propertySet);
    DateTime AMDocument.Modified { set => Com.Modified = value; }
    string AMDocument.ModifiedBy { set => Com.ModifiedBy = value; }
    string AMDocument.ImportedFrom { set => Com.ImportedFrom = value; }
    void AMDocument.SaveProperties(AMPropertyCollection properties) => Com.SaveProperties(properties);
    AMTableViewCollection AMDocument.OutgoingDocRefs(AMDocRefType refType, bool recursive) => Com.OutgoingDocRefs(refType, recursive);
    void AMDocument.DeleteOutGoingDocRefWithID(string id) => Com.DeleteOutGoingDocRefWithID(id);
    AMDocRef AMDocument.NewDocRef(ref object target, AMDocRefType refType) => Com.NewDocRef(ref target, refType);
  }
}
