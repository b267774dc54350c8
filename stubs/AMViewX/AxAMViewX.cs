// Stand-in for the host's document viewer ActiveX control (not the real product): a plain WinForms
// control that shows a file's text, or its picture for image files, or a background message.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using FenveTor.InnoCielo.Interop.AMViewX2Ex;

namespace AxFenveTor.InnoCielo.Interop.AMViewX2Ex
{
  public class AxAMViewX : UserControl, ISupportInitialize
  {
    static readonly string[] pictureExtensions = { ".png", ".jpg", ".jpeg", ".bmp", ".gif" };

    readonly Label background = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
    readonly TextBox text = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Visible = false };
    readonly PictureBox picture = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom, Visible = false };
    readonly Dictionary<string, object> properties = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

    public AxAMViewX()
    {
      Controls.AddRange(new Control[] { text, picture, background });
    }

    /// <summary>The control's saved state; the stand-in keeps none.</summary>
    public AxHost.State OcxState { get; set; }

    /// <summary>The file shown, null when none.</summary>
    public string FileName { get; private set; }

    /// <summary>The background message, null when none.</summary>
    public string BgString => background.Text.Length == 0 ? null : background.Text;

    /// <summary>The text shown of a text file.</summary>
    public string ShownText => text.Visible ? text.Text : null;

    public void PutBgString(string message, BGSTRINGTYPES type)
    {
      background.Text = message ?? string.Empty;
      background.AutoEllipsis = type != BGSTRINGTYPES.BGSTR_NOELLIPSES;
    }

    /// <summary>Shows the file (ShowFileEx2ShowFile) or empties the viewer.</summary>
    public void ShowFileEx2(string fileName, int flags, string format, string documentId, object markups, object options)
    {
      FileName = null;
      text.Visible = picture.Visible = false;
      picture.Image?.Dispose();
      picture.Image = null;
      if (flags != (int)BCViewerStartupFlags.ShowFileEx2ShowFile || !File.Exists(fileName))
      {
        return;
      }
      FileName = fileName;
      if (Array.IndexOf(pictureExtensions, Path.GetExtension(fileName).ToLowerInvariant()) >= 0)
      {
        using (var stream = File.OpenRead(fileName))
        {
          picture.Image = new Bitmap(Image.FromStream(stream));
        }
        picture.Visible = true;
      }
      else
      {
        text.Text = File.ReadAllText(fileName);
        text.Visible = true;
      }
    }

    /// <summary>Sets a viewer property; an empty value clears it.</summary>
    public void PutProperty(ref object name, ref object value)
    {
      if (value is string s && s.Length == 0)
      {
        properties.Remove((string)name);
      }
      else
      {
        properties[(string)name] = value;
      }
    }

    public void GetProperty(ref object name, ref object value)
    {
      properties.TryGetValue((string)name, out value);
    }

    public void AboutBox()
    {
      MessageBox.Show(this, "Document viewer (stand-in)", "About");
    }

    /// <summary>The stand-in viewer has no options to set.</summary>
    public void ViewOpts(int ownerWindow)
    {
    }

    void ISupportInitialize.BeginInit() { }

    void ISupportInitialize.EndInit() { }
  }
}
