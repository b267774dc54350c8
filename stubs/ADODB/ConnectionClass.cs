// Stand-in for the ADO (ADODB) COM interop (not the real library): a Connection opens its connection
// string through the PostgreSQL ADO.NET provider (Npgsql), so a test of the connection succeeds against
// a running server and fails with the server's message otherwise. An OLE DB "Provider=" entry, which
// ADO.NET providers do not take, is left out.
using System;
using System.Data.Common;
using System.Linq;
using System.Runtime.InteropServices;
using Npgsql;

namespace ADODB
{
  [ProgId("ADODB.Connection")]
  public class ConnectionClass
  {
    NpgsqlConnection connection;

    public void Open(string ConnectionString, string UserID, string Password, int Options)
    {
      var builder = new DbConnectionStringBuilder { ConnectionString = ConnectionString };
      foreach (var key in builder.Keys.Cast<string>().Where(k => string.Equals(k, "Provider", StringComparison.OrdinalIgnoreCase)).ToList())
      {
        builder.Remove(key);
      }
      var npgsql = new NpgsqlConnectionStringBuilder(builder.ConnectionString);
      if (!string.IsNullOrEmpty(UserID)) npgsql.Username = UserID;
      if (!string.IsNullOrEmpty(Password)) npgsql.Password = Password;
      connection = new NpgsqlConnection(npgsql.ConnectionString);
      connection.Open();
    }

    public void Close()
    {
      connection?.Close();
      connection = null;
    }
  }
}
