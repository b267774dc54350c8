// Stand-in for the LumiSoft.Net mail library (not the real library): the message or one of its parts.
using System;
using System.IO;
using MimeKit;

namespace LumiSoft.Net.Mime
{
  public class MimeEntity
  {
    readonly MimeMessage message;
    readonly MimePart part;

    /// <summary>
    /// Only one of the two is set, so a message entity gives null or no bytes for the part members
    /// and a part entity gives null for the header ones; LumiSoft reads each entity's own headers.
    /// </summary>
    internal MimeEntity(MimeMessage message, MimePart part)
    {
      this.message = message;
      this.part = part;
    }

    public string Subject
    {
      get { return message?.Subject; }
    }

    public AddressList From
    {
      get { return message == null ? null : new AddressList(message.From); }
    }

    public AddressList To
    {
      get { return message == null ? null : new AddressList(message.To); }
    }

    public AddressList Cc
    {
      get { return message == null ? null : new AddressList(message.Cc); }
    }

    public DateTime Date
    {
      get { return message == null ? DateTime.MinValue : message.Date.LocalDateTime; }
    }

    public string MessageID
    {
      get { return message?.MessageId; }
    }

    public string InReplyTo
    {
      get { return message?.InReplyTo; }
    }

    public string ContentDisposition_FileName
    {
      get { return part?.ContentDisposition?.FileName; }
    }

    public string ContentType_Name
    {
      get { return part?.ContentType.Name; }
    }

    public string ContentID
    {
      get { return part?.ContentId; }
    }

    /// <summary>The part's content, decoded from its transfer encoding.</summary>
    public byte[] DataDecoded
    {
      get
      {
        using (var data = new MemoryStream())
        {
          part?.Content?.DecodeTo(data);
          return data.ToArray();
        }
      }
    }
  }
}
