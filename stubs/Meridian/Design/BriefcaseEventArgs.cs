// Stand-in for the host API (not the real product): an event about a briefcase.
using System;
using FenveTor.InnoCielo.Meridian.Scripting;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BriefcaseEventArgs : EventArgs
  {
    public BCSBriefcase Briefcase { get; set; }
  }
}
