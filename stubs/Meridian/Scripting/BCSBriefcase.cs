// Stand-in for the host API (not the real product): a briefcase (a package of documents for another
// vault). The parts that use it add its members.
namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public partial class BCSBriefcase
  {
  }
}
