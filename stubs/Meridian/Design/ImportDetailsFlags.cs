// Stand-in for the host API (not the real product): how a document being imported comes in.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public enum ImportDetailsFlags
  {
    None = 0,
    Link = 1,
    DocumentCopy_Master_To_Project_Folder = 2,
    DocumentLink_Master_To_Project_Folder = 3,
    DocumentCopy_Project_Folder_To_Project_Folder = 4,
  }
}
