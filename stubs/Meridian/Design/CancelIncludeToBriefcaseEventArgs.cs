// Stand-in for the host API (not the real product): before a document is included in a briefcase.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelIncludeToBriefcaseEventArgs : IncludeToBriefcaseEventArgs
  {
    public bool Cancel { get; set; }
    public bool CheckOut { get; set; }
    public bool SkipContent { get; set; }
  }
}
