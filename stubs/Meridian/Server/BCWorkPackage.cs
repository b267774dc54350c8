// Stand-in for the host API (not the real product): work packages (work areas). The stand-in vault has one,
// the master work package with an empty ID; documents all live in it.
using System;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCWorkPackage : BCObject
  {
    public BCWorkPackage(BCRepository repository, string id, string name) : base(repository)
    {
      ID = id;
      Name = name;
    }

    public string ID { get; private set; }
    public string Name { get; private set; }
    public string Path => "\\" + Name;

    /// <summary>The work package this one was branched from; Nothing for the master.</summary>
    public BCWorkPackage ParentWorkPackage => null;
  }

  public partial class BCWorkPackageTemplate : BCObject
  {
    public BCWorkPackageTemplate(BCRepository repository, string name) : base(repository)
    {
      Name = name;
    }

    public string Name { get; private set; }
  }
}
