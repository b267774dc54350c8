// Stand-in for the host API (not the real product): one property written to or read from a briefcase.
namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class CancelBriefcasePropertyEventArgs : CancelCurrentObjectEventArgs
  {
    public Scripting.BCSBriefcase Briefcase { get; set; }
    public string PropertyName { get; set; }
    public object PropertyValue { get; set; }
  }
}
