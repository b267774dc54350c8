// Stand-in for the host's server-to-server calls (not the real product): a vault script function run on a
// remote vault. The remote server is this machine: its vault is the file named by the vault name (see
// Vault.Locate); an address that is not this machine cannot be reached.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Client
{
  public static class RemoteVaults
  {
    /// <summary>The host's error code for a document that is not in the vault.</summary>
    public const int DocumentNotFound = -2147213106;
    /// <summary>The error code of a server that cannot be reached.</summary>
    public const int ServerNotFound = -2146697209;

    /// <summary>Runs the function in the remote vault, for the document with the global ID when one is given.
    /// The vault name may carry "&amp;workarea=ID".</summary>
    public static object Call(string url, string userName, string password, string vaultName, string globalId, string functionName, object arguments)
    {
      Uri uri;
      if (!Uri.TryCreate(url, UriKind.Absolute, out uri) || !(uri.IsLoopback || string.Equals(uri.Host, Environment.MachineName, StringComparison.OrdinalIgnoreCase)))
      {
        throw new MeridianException("Server not found: " + url, new COMException("The server " + url + " cannot be reached.", ServerNotFound));
      }
      var name = vaultName.Split('&')[0];
      var file = Vault.Locate(name);
      if (!System.IO.File.Exists(file))
      {
        throw new MeridianException("Vault not found: " + name, new COMException("The vault " + name + " is not on the server.", ServerNotFound));
      }
      using (var repository = BCRepository.Open(file))
      {
        var account = (userName ?? "").Split('\\').Last();
        if (!repository.Vault.Users.Any(u => string.Equals(u.Name, account, StringComparison.OrdinalIgnoreCase)))
        {
          throw new UnauthorizedAccessException("Access denied for " + userName);
        }
        BCSDocument document = null;
        if (!string.IsNullOrEmpty(globalId))
        {
          var id = repository.Vault.Documents.FirstOrDefault(d => d.GetProperty("AMDocumentPropertySet._GlobalID") == globalId)?.Id;
          if (id == null)
          {
            throw new MeridianException("Document not found: " + globalId, new COMException("Document not found.", DocumentNotFound));
          }
          document = new BCSDocument(repository, id);
        }
        var result = VaultScripts.Evaluate(repository, document, functionName, arguments);
        repository.Save();
        return result;
      }
    }
  }
}
