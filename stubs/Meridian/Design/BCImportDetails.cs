// Stand-in for the host API (not the real product): how the document being imported comes in.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCImportDetails
  {
    public ImportDetailsFlags Details { get; set; }
  }
}
