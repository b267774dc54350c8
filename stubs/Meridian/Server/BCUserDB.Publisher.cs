// Stand-in for the host API (not the real product): the account of a user of the server. The stand-in
// server's accounts are the users' names (a server opened by machine name alone knows no vault).
using System;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCUserDB
  {
    public string GetUserAccount(string userName)
    {
      return vault?.Users.FirstOrDefault(u => string.Equals(u.Name, userName, StringComparison.OrdinalIgnoreCase))?.Name ?? userName;
    }
  }
}
