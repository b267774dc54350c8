// Stand-in for the ALLALIO remote-access web service of a site (not the real product): SOAP 1.1
// (document/literal, wrapped) over HTTP on this machine. The project-portal start folders are rows of the
// site's WebProjects table; CallWithStringArray runs the ALLALIO function on the site's own stand-in vault
// (its vault scripts, for the document with the global ID given) or answers the service's own functions
// (ALLALIORetract, ALLALIORequesCredentials). A retract removes the document from the served vault, unless the
// served site itself asks (from the project portal this service bridges).
using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Scripting;
using FenveTor.InnoCielo.Meridian.Server;

namespace RemoteAccessService
{
  /// <summary>
  /// A background thread takes requests from the listener one at a time and handles each before the
  /// next. Each request is handled under a lock: it opens the vault file afresh, answers the first
  /// element of the SOAP body by its local name, and saves the vault, so between requests all state
  /// lives in the file. Any exception becomes a SOAP fault with status 500. For
  /// CallWithStringArray, each argN element becomes a single string or a string array, and trailing
  /// missing arguments are dropped. The result is then encoded with xsi:type attributes. Dispose
  /// closes the listener, which ends the serving loop.
  /// </summary>
  public class RemoteAccessServer : IDisposable
  {
    static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
    static readonly XNamespace Tns = "http://tempuri.org/";
    static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";
    static readonly XNamespace Xsd = "http://www.w3.org/2001/XMLSchema";

    readonly HttpListener listener = new HttpListener();
    readonly object gate = new object();
    readonly string vaultFile;

    /// <summary>Serves on the prefix (http://127.0.0.1:port/...) for the site whose vault is the file.</summary>
    public RemoteAccessServer(string prefix, string vaultFile)
    {
      this.vaultFile = Path.GetFullPath(vaultFile);
      listener.Prefixes.Add(prefix.EndsWith("/") ? prefix : prefix + "/");
      listener.Start();
      new Thread(Serve) { IsBackground = true }.Start();
    }

    void Serve()
    {
      while (listener.IsListening)
      {
        HttpListenerContext context;
        try { context = listener.GetContext(); }
        catch (HttpListenerException) { return; }
        catch (ObjectDisposedException) { return; }
        Handle(context);
      }
    }

    void Handle(HttpListenerContext context)
    {
      XElement reply;
      var status = 200;
      try
      {
        var request = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First();
        lock (gate)
        {
          using (var repository = BCRepository.Open(vaultFile))
          {
            reply = Answer(repository, request);
            repository.Save();
          }
        }
      }
      catch (Exception ex)
      {
        status = 500;
        reply = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", ex.Message),
          new XElement("detail", new XElement(Tns + "Message", ex.Message)));
      }
      var body = Encoding.UTF8.GetBytes(new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
        new XAttribute(XNamespace.Xmlns + "xsi", Xsi), new XAttribute(XNamespace.Xmlns + "xsd", Xsd), new XAttribute(XNamespace.Xmlns + "tns", Tns),
        new XElement(Soap + "Body", reply))).ToString(SaveOptions.DisableFormatting));
      context.Response.StatusCode = status;
      context.Response.ContentType = "text/xml; charset=utf-8";
      context.Response.ContentLength64 = body.Length;
      context.Response.OutputStream.Write(body, 0, body.Length);
      context.Response.Close();
    }

    XElement Answer(BCRepository repository, XElement request)
    {
      var op = request.Name.LocalName;
      Func<string, string> arg = n => (string)request.Element(Tns + n);
      var projects = repository.Vault.Table("WebProjects");
      switch (op)
      {
        case "AddStartFolder":
          var folder = request.Element(Tns + "startFolder");
          Func<string, string> field = n => (string)folder.Element(Tns + n);
          DeleteProject(projects, field("Project"), field("ShareName"));
          var row = projects.AddRow();
          foreach (var column in new[] { "Project", "ProjectPath", "WorkspaceID", "FolderID", "Info", "ShareName", "SiteUrl" })
          {
            projects.Set(row, projects.ColumnIndex(column), field(column));
          }
          projects.Set(row, projects.ColumnIndex("Active"), field("Active") == "true" ? 1 : 0);
          return new XElement(Tns + "AddStartFolderResponse");
        case "UpateStatusStartFolder":
          var rows = Rows(projects, arg("project"), arg("shareName"));
          if (rows.Length == 0)
          {
            throw new ArgumentException("No start folder for project " + arg("project"));
          }
          foreach (var r in rows)
          {
            projects.Set(r, projects.ColumnIndex("Active"), int.Parse(arg("status"), CultureInfo.InvariantCulture));
          }
          return new XElement(Tns + "UpateStatusStartFolderResponse");
        case "DeleteStartFolder":
          DeleteProject(projects, arg("project"), arg("shareName"));
          return new XElement(Tns + "DeleteStartFolderResponse");
        case "CallWithStringArray":
          var args = new[] { "arg1", "arg2", "arg3", "arg4" }.Select(n => request.Element(Tns + n))
            .Select(e => e == null ? null : e.Elements().Select(x => (string)x).ToArray())
            .Select(a => a == null ? null : a.Length == 1 ? (object)a[0] : a).ToArray();
          var last = Array.FindLastIndex(args, a => a != null);
          var result = Call(repository, arg("functionName"), arg("documentID"), args.Take(last + 1).ToArray());
          return new XElement(Tns + "CallWithStringArrayResponse", Value(Tns + "CallWithStringArrayResult", result), new XElement(Tns + "errorCode", 0));
        default:
          throw new NotSupportedException("Operation not supported by the stand-in: " + op);
      }
    }

    static VaultRow[] Rows(VaultTable projects, string project, string share)
    {
      return projects.Rows.Where(r => projects.Compare(r, projects.ColumnIndex("Project"), project) == 0 &&
        projects.Compare(r, projects.ColumnIndex("ShareName"), share) == 0).ToArray();
    }

    static void DeleteProject(VaultTable projects, string project, string share)
    {
      projects.Rows.RemoveAll(Rows(projects, project, share).Contains);
    }

    object Call(BCRepository repository, string function, string globalId, object[] args)
    {
      BCSDocument document = null;
      if (!string.IsNullOrEmpty(globalId))
      {
        var id = repository.Vault.Documents.FirstOrDefault(d => d.GetProperty("AMDocumentPropertySet._GlobalID") == globalId)?.Id;
        if (id == null)
        {
          return new object[] { "", "", "Document not found", "" };
        }
        document = new BCSDocument(repository, id);
      }
      switch (function)
      {
        case "ALLALIORequesCredentials":
          // The portal site's credentials for the share's workspace service, kept as vault properties.
          return new[] { repository.Vault.GetProperty("KronodocUser"), repository.Vault.GetProperty("KronodocPassword") };
        case "ALLALIORetract":
          if (document == null)
          {
            return new object[] { "Document not found" };
          }
          // The served site itself asks (its own share name as the remote vault): a retract from the project portal
          // this service bridges, and the site's document stays.
          var own = repository.Vault.Table("ThisVaultShareName");
          if (own.Rows.Any(r => own.Compare(r, 0, args.FirstOrDefault()) == 0))
          {
            return new object[] { "Document retracted from the project portal" };
          }
          repository.Vault.Documents.RemoveAll(d => d.Id == document.ID);
          return new object[] { string.Format("Document retracted from '{0}'", repository.Vault.Name) };
        default:
          return VaultScripts.Evaluate(repository, document, function, args);
      }
    }

    /// <summary>An Object-typed element: xsi:type of the value, arrays as ArrayOfAnyType / ArrayOfString.</summary>
    static XElement Value(XName name, object value)
    {
      if (value == null || value is DBNull)
      {
        return new XElement(name, new XAttribute(Xsi + "nil", true));
      }
      if (value is string[] strings)
      {
        return new XElement(name, new XAttribute(Xsi + "type", "tns:ArrayOfString"), strings.Select(s => Value(Tns + "string", s)));
      }
      if (value is IEnumerable list && !(value is string))
      {
        return new XElement(name, new XAttribute(Xsi + "type", "tns:ArrayOfAnyType"), list.Cast<object>().Select(v => Value(Tns + "anyType", v)));
      }
      string type, text;
      switch (value)
      {
        case bool b: type = "boolean"; text = b ? "true" : "false"; break;
        case int i: type = "int"; text = i.ToString(CultureInfo.InvariantCulture); break;
        case double d: type = "double"; text = d.ToString("R", CultureInfo.InvariantCulture); break;
        case DateTime t: type = "dateTime"; text = t.ToString("o", CultureInfo.InvariantCulture); break;
        default: type = "string"; text = Convert.ToString(value, CultureInfo.InvariantCulture); break;
      }
      return new XElement(name, new XAttribute(Xsi + "type", "xsd:" + type), text);
    }

    public void Dispose()
    {
      listener.Close();
    }
  }
}
