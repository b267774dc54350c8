// Stand-in for the LumiSoft.Net mail library (not the real library): a parsed mail, parsed by MimeKit.
using System.IO;
using System.Linq;
using MimeKit;

namespace LumiSoft.Net.Mime
{
  public class Mime
  {
    readonly MimeMessage message;

    Mime(MimeMessage message)
    {
      this.message = message;
    }

    public static Mime Parse(string file)
    {
      using (var stream = File.OpenRead(file))
      {
        return new Mime(MimeMessage.Load(stream));
      }
    }

    /// <summary>The message itself, with its headers.</summary>
    public MimeEntity MainEntity
    {
      get { return new MimeEntity(message, null); }
    }

    /// <summary>The parts that are attachments or that the body refers to by Content-ID (inline images), not the
    /// text and HTML bodies.</summary>
    public MimeEntity[] Attachments
    {
      get
      {
        return message.BodyParts.OfType<MimePart>().Where(p => p.IsAttachment || (!string.IsNullOrEmpty(p.ContentId) && !(p is TextPart)))
          .Select(p => new MimeEntity(null, p)).ToArray();
      }
    }
  }
}
