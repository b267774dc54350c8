// Stand-in for the host API (not the real product): a page an extension hands the host. The host
// (stubs/MeridianClient or a test) sets ExtensionHost and ReadOnly and raises the page events through
// the public Raise* methods.
using System;
using System.ComponentModel;
using System.Windows.Forms;
using FenveTor.InnoCielo.Meridian.Extensions;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtensionPageControl : UserControl
  {
    bool readOnly;

    public string Caption { get; set; }

    public IBCExtensionHost ExtensionHost { get; set; }

    public bool ReadOnly
    {
      get { return readOnly; }
      set
      {
        if (readOnly != value)
        {
          readOnly = value;
          ReadOnlyChanged?.Invoke(this, EventArgs.Empty);
        }
      }
    }

    public event EventHandler ReadOnlyChanged;
    public event EventHandler<CancelEventArgs> VisibilityCheck;
    public event EventHandler<InitializeEventArgs> DataInitialize;
    public event EventHandler<PageShowEventArgs> Shown;
    public event EventHandler<PageDataValidateEventArgs> DataValidating;
    public event EventHandler DataValidated;
    public event EventHandler DataRelease;

    /// <summary>True when no VisibilityCheck handler cancels.</summary>
    public bool RaiseVisibilityCheck()
    {
      var e = new CancelEventArgs();
      VisibilityCheck?.Invoke(this, e);
      return !e.Cancel;
    }

    public void RaiseDataInitialize() => DataInitialize?.Invoke(this, new InitializeEventArgs { Host = ExtensionHost });

    public void RaiseShown() => Shown?.Invoke(this, new PageShowEventArgs());

    /// <summary>True when the data is valid (no DataValidating handler cancels).</summary>
    public bool RaiseDataValidating()
    {
      var e = new PageDataValidateEventArgs();
      DataValidating?.Invoke(this, e);
      return !e.Cancel;
    }

    public void RaiseDataValidated() => DataValidated?.Invoke(this, EventArgs.Empty);

    public void RaiseDataRelease() => DataRelease?.Invoke(this, EventArgs.Empty);
  }
}
