// Stand-in for the host API (not the real product): the users' work lists; the stand-in keeps one per
// vault user, found by position or by the user's name.
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCWorkList : IDisposable
  {
    public string User => user?.Name;
    public string UserFullName => user?.FullName ?? user?.Name;

    public void Dispose() { }
  }

  public partial class BCWorkLists : BCReadOnlyCollection<BCWorkList>
  {
    public BCWorkLists(IEnumerable<BCWorkList> items) : base(items, w => new object[] { w.User }) { }

    /// <summary>The work list of a user (one with no user when the vault has no such user).</summary>
    public BCWorkList this[string name] =>
      Items.FirstOrDefault(w => string.Equals(w.User, name, StringComparison.OrdinalIgnoreCase)) ?? new BCWorkList(null);
  }
}
