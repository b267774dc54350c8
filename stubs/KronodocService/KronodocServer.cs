// Stand-in for the Kronodoc project-portal SOAP service (not the real product): document/literal SOAP
// over HTTP on this machine, answering the operations the project portal link sends
// (IssueAuthenticationTicket, ListWorkspaces, ListFolders, GetFolderStructure, CheckFolderPath) over the
// users, workspaces and folders kept in one XML data file.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace KronodocService
{
  public class KronodocServer : IDisposable
  {
    static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
    static readonly XNamespace Kd = "http://www.kronodoc.fi/ws";

    readonly HttpListener listener = new HttpListener();
    readonly object gate = new object();
    readonly string dataFile;

    /// <summary>The users, workspaces, statuses, folders and issued tickets.</summary>
    public XElement Data { get; private set; }

    /// <summary>Serves on the prefix (http://127.0.0.1:port/); the data file is made with a small sample when missing.</summary>
    public KronodocServer(string prefix, string dataFile)
    {
      this.dataFile = dataFile;
      Data = !string.IsNullOrEmpty(dataFile) && File.Exists(dataFile) ? XElement.Load(dataFile) : Sample();
      Save();
      listener.Prefixes.Add(prefix.EndsWith("/") ? prefix : prefix + "/");
      listener.Start();
      new Thread(Serve) { IsBackground = true }.Start();
    }

    public static XElement Sample()
    {
      return new XElement("Kronodoc",
        new XElement("User", new XAttribute("name", "kduser"), new XAttribute("password", "kdpass")),
        new XElement("Status", new XAttribute("id", "1"), new XAttribute("name", "Active")),
        new XElement("Status", new XAttribute("id", "2"), new XAttribute("name", "Frozen"), new XAttribute("frozen", "1")),
        new XElement("Workspace", new XAttribute("id", "12"), new XAttribute("code", "P12"), new XAttribute("name", "Plant 12"),
          new XAttribute("type", "Project"), new XAttribute("status", "1"), new XAttribute("Description", "Plant 12 project")),
        new XElement("Workspace", new XAttribute("id", "13"), new XAttribute("code", "P13"), new XAttribute("name", "Old plant"),
          new XAttribute("type", "Project"), new XAttribute("status", "2"), new XAttribute("Description", "Closed")),
        Folder("100", "12", "", "Engineering"), Folder("101", "12", "100", "Process"), Folder("102", "12", "101", "Pumps"),
        Folder("103", "12", "100", "Civil"), Folder("104", "12", "", "Templates"), Folder("105", "12", "", "Searches"));
    }

    static XElement Folder(string id, string workspace, string parent, string name)
    {
      return new XElement("Folder", new XAttribute("id", id), new XAttribute("workspace", workspace),
        new XAttribute("parent", parent), new XAttribute("name", name));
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
          reply = Answer(request, context.Request.Cookies);
        }
      }
      catch (Exception ex)
      {
        status = 500;
        reply = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Client"), new XElement("faultstring", ex.Message),
          new XElement("detail", new XElement(Kd + "Message", ex.Message)));
      }
      var body = Encoding.UTF8.GetBytes(new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
        new XElement(Soap + "Body", reply))).ToString(SaveOptions.DisableFormatting));
      context.Response.StatusCode = status;
      context.Response.ContentType = "text/xml; charset=utf-8";
      context.Response.ContentLength64 = body.Length;
      context.Response.OutputStream.Write(body, 0, body.Length);
      context.Response.Close();
    }

    XElement Answer(XElement request, CookieCollection cookies)
    {
      var op = request.Name.LocalName;
      Func<string, string> arg = n => (string)request.Element(Kd + n);
      var user = SignIn(arg("uidpwd"), cookies, op == "IssueAuthenticationTicket");
      var workspace = arg("workspaceid") ?? Data.Elements("Workspace").FirstOrDefault(w => (string)w.Attribute("code") == arg("workspace"))?.Attribute("id")?.Value;
      XElement response;
      switch (op)
      {
        case "IssueAuthenticationTicket":
          var ticket = "KDTICKET=" + Guid.NewGuid().ToString("N");
          Data.Add(new XElement("Ticket", new XAttribute("value", ticket), new XAttribute("user", user), new XAttribute("username", arg("username") ?? "")));
          response = new XElement(Kd + "Response", new XElement(Kd + "AuthenticationTicket", new XElement(Kd + "Ticket", ticket)));
          break;
        case "ListWorkspaces":
          response = new XElement(Kd + "Response", Statuses(),
            new XElement(Kd + "WorkspaceList", Data.Elements("Workspace").Select(w => new XElement(Kd + "Workspace",
              w.Attributes().Where(a => a.Name != "Description"), new XElement(Kd + "Description", (string)w.Attribute("Description"))))));
          break;
        case "ListFolders":
          Workspace(workspace);
          var ids = request.Elements(Kd + "folderids").Select(e => e.Value).ToList();
          var folders = Data.Elements("Folder").Where(f => (string)f.Attribute("workspace") == workspace &&
            (arg("rootfolders") == "1" ? (string)f.Attribute("parent") == "" : ids.Contains((string)f.Attribute("id"))));
          response = new XElement(Kd + "Response", folders.Select(FolderElement));
          break;
        case "GetFolderStructure":
          Workspace(workspace);
          var start = FindFolder(workspace, arg("folderid")) ?? throw new ArgumentException("Folder not found: " + arg("folderid"));
          int depth;
          response = new XElement(Kd + "Response", new XElement(Kd + "FolderTree", Node(start, int.TryParse(arg("depth"), out depth) && depth >= 0 ? depth : int.MaxValue)));
          break;
        case "CheckFolderPath":
          Workspace(workspace);
          var parent = arg("startfolderid") ?? "";
          XElement folder = null;
          foreach (var name in request.Elements(Kd + "pathfolder").Select(e => e.Value))
          {
            folder = Data.Elements("Folder").FirstOrDefault(f => (string)f.Attribute("workspace") == workspace &&
              (string)f.Attribute("parent") == parent && string.Equals((string)f.Attribute("name"), name, StringComparison.OrdinalIgnoreCase));
            if (folder == null)
            {
              var id = (Data.Elements("Folder").Select(f => int.Parse((string)f.Attribute("id"))).DefaultIfEmpty(99).Max() + 1).ToString();
              folder = Folder(id, workspace, parent, name);
              Data.Add(folder);
            }
            parent = (string)folder.Attribute("id");
          }
          Save();
          response = new XElement(Kd + "Response", folder == null ? null : FolderElement(folder));
          break;
        default:
          throw new NotSupportedException("Operation not supported by the stand-in: " + op);
      }
      return new XElement(Kd + op + "Response", response);
    }

    string SignIn(string uidpwd, CookieCollection cookies, bool needPassword)
    {
      if (!string.IsNullOrEmpty(uidpwd))
      {
        var pair = Encoding.ASCII.GetString(Convert.FromBase64String(uidpwd)).Split(new[] { ':' }, 2);
        if (pair.Length == 2 && Data.Elements("User").Any(u => (string)u.Attribute("name") == pair[0] && (string)u.Attribute("password") == pair[1]))
        {
          return pair[0];
        }
        throw new UnauthorizedAccessException("Wrong user name or password");
      }
      var ticket = needPassword ? null : Data.Elements("Ticket").FirstOrDefault(t => cookies.Cast<Cookie>().Any(c => c.Name + "=" + c.Value == (string)t.Attribute("value")));
      if (ticket == null)
      {
        throw new UnauthorizedAccessException("Not signed in");
      }
      return (string)ticket.Attribute("user");
    }

    void Workspace(string id)
    {
      if (!Data.Elements("Workspace").Any(w => (string)w.Attribute("id") == id))
      {
        throw new ArgumentException("Workspace not found: " + id);
      }
    }

    XElement FindFolder(string workspace, string id)
    {
      return Data.Elements("Folder").FirstOrDefault(f => (string)f.Attribute("workspace") == workspace && (string)f.Attribute("id") == id);
    }

    XElement Statuses()
    {
      return new XElement(Kd + "Attributes", Data.Elements("Status").Select(s => new XElement(Kd + "WorkspaceStatus",
        new XAttribute("id", (string)s.Attribute("id")), new XAttribute("name", (string)s.Attribute("name")),
        s.Attribute("frozen") == null ? null : new XElement(Kd + "frozen", (string)s.Attribute("frozen")))));
    }

    static XElement FolderElement(XElement f)
    {
      return new XElement(Kd + "Folder", new XAttribute("id", (string)f.Attribute("id")), new XAttribute("name", (string)f.Attribute("name")));
    }

    XElement Node(XElement f, int depth)
    {
      var children = Data.Elements("Folder").Where(c => (string)c.Attribute("workspace") == (string)f.Attribute("workspace") &&
        (string)c.Attribute("parent") == (string)f.Attribute("id")).ToList();
      return new XElement(Kd + "FolderTreeNode", new XAttribute("id", (string)f.Attribute("id")), new XAttribute("name", (string)f.Attribute("name")),
        new XAttribute("haschildren", children.Count > 0 ? "1" : "0"),
        depth > 0 ? children.Select(c => Node(c, depth - 1)) : null);
    }

    void Save()
    {
      if (!string.IsNullOrEmpty(dataFile))
      {
        Data.Save(dataFile);
      }
    }

    public void Dispose()
    {
      listener.Close();
    }
  }
}
