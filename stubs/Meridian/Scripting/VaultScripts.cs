// Stand-in for the host's vault scripts (not the real product): the script functions a vault holds. The
// ALLALIO functions a remote site calls are written here as the sites' vault scripts write them: they create
// the script-callable FenveTor.AllalioSupport object by its ProgId and call it. Other functions are kept in
// the vault (Vault.ScriptFunctions): a value, or after '=' an expression over the arguments (ScriptExpression.cs).
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Scripting
{
  public static class VaultScripts
  {
    /// <summary>Evaluates the function with the arguments (one value or an array) for the current document.</summary>
    public static object Evaluate(BCRepository repository, BCSDocument document, string name, object arguments)
    {
      var args = BCSQuery.Values(arguments);
      Func<int, object> arg = i => i < args.Length ? args[i] : null;
      switch (name)
      {
        case "ALLALIODocumentStatus":
          return Support(repository, "DocumentStatus", arg(0), arg(1));
        case "ALLALIODocumentWpID":
          return Support(repository, "GetWpIDWithDocGlobalID", arg(0));
        case "ALLALIORequestOwnership":
        case "ALLALIORequestOwnershipHub":
          return Support(repository, "RequestOwner", Current(document, name).ID, arg(0), arg(1), arg(2), Convert.ToBoolean(arg(4) ?? false));
        case "ALLALIORequestToSend":
        case "ALLALIORequestToSendHub":
          return Support(repository, "RequestToSend", Current(document, name).ID, arg(0));
        case "ALLALIOAddShare":
          return Support(repository, "AddShareName", Current(document, name).ID, arg(0));
        case "ALLALIOGetValues":
          using (var table = new BCSTable(repository.Vault, (string)arg(0)))
          {
            return table.GetValues(arg(1), arg(2), arg(3), arg(4), arg(5));
          }
      }
      var function = repository.Vault.ScriptFunctions.FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
      if (function == null)
      {
        throw new MeridianException("Script function not found: " + name, new COMException("Unknown script function " + name, -2147352319));
      }
      return string.IsNullOrEmpty(function.Value) ? null
        : function.Value.StartsWith("=") ? ScriptExpression.Evaluate(function.Value.Substring(1), args) : ValueOf(function.Value);
    }

    static object ValueOf(string text)
    {
      bool b;
      if (bool.TryParse(text, out b))
      {
        return b;
      }
      int i;
      if (int.TryParse(text, out i))
      {
        return i;
      }
      return text;
    }

    static BCSDocument Current(BCSDocument document, string name)
    {
      return document ?? throw new MeridianException(name + " needs a document");
    }

    /// <summary>CreateObject("FenveTor.AllalioSupport") as the vault script does, then a call on it.</summary>
    static object Support(BCRepository repository, string method, params object[] args)
    {
      var support = ComObjects.Create("FenveTor.AllalioSupport");
      support.GetType().GetProperty("Repository").SetValue(support, repository);
      try
      {
        return support.GetType().GetMethod(method).Invoke(support, args);
      }
      catch (TargetInvocationException ex)
      {
        throw ex.InnerException;
      }
    }
  }

  /// <summary>Creation by ProgId: the class of a loaded program whose ProgId attribute or full name fits.</summary>
  public static class ComObjects
  {
    public static object Create(string progId)
    {
      foreach (var assembly in AppDomain.CurrentDomain.GetAssemblies())
      {
        Type[] types;
        try { types = assembly.GetTypes(); }
        catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(t => t != null).ToArray(); }
        var type = types.FirstOrDefault(t => t.FullName == progId || t.GetCustomAttribute<ProgIdAttribute>()?.Value == progId);
        if (type != null)
        {
          return Activator.CreateInstance(type);
        }
      }
      throw new COMException("Cannot create ActiveX component " + progId, -2146827859);
    }
  }
}
