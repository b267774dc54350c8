using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace FenveTor.Tests
{
  /// <summary>Answers the dialogs and message boxes the code under test opens, as a user would: a timer
  /// on the test's thread hands each newly shown form to the answer registered for its type; message
  /// boxes are answered with the button MessageAnswer names and their texts kept. An answer that fails
  /// closes the forms, and Dispose throws its error.</summary>
  sealed class Dialogs : IDisposable
  {
    readonly Timer timer = new Timer { Interval = 50 };
    readonly List<KeyValuePair<Func<Form, bool>, Action<Form>>> answers = new List<KeyValuePair<Func<Form, bool>, Action<Form>>>();
    readonly HashSet<Form> seen = new HashSet<Form>();
    Exception error;

    public readonly List<string> Messages = new List<string>();

    public string MessageAnswer = "OK";

    public Dialogs()
    {
      timer.Tick += Tick;
      timer.Start();
    }

    public Dialogs Answer<T>(Action<T> action) where T : Form
    {
      answers.Add(new KeyValuePair<Func<Form, bool>, Action<Form>>(f => f is T, f => action((T)f)));
      return this;
    }

    /// <summary>Answers the form of this name.</summary>
    public Dialogs Answer(string formName, Action<Form> action)
    {
      answers.Add(new KeyValuePair<Func<Form, bool>, Action<Form>>(f => f.Name == formName, action));
      return this;
    }

    void Tick(object sender, EventArgs e)
    {
      foreach (var form in Application.OpenForms.Cast<Form>().ToList())
      {
        if (!form.Visible || !seen.Add(form))
        {
          continue;
        }
        var answer = answers.FirstOrDefault(a => a.Key(form)).Value;
        if (answer != null)
        {
          // Run from the message loop, not inside this tick, so that the timer keeps ticking in the
          // modal loops the answer opens.
          form.BeginInvoke((Action)(() => Run(() => answer(form))));
        }
        else if (form.GetType().Name.Contains("MessageBox"))
        {
          Run(() =>
          {
            Messages.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form));
            var button = All(form).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == MessageAnswer);
            if (button != null) button.PerformClick(); else form.Close();
          });
        }
      }
    }

    void Run(Action action)
    {
      try
      {
        action();
      }
      catch (Exception ex)
      {
        error = error ?? ex;
        foreach (var open in Application.OpenForms.Cast<Form>().Reverse().ToList())
        {
          open.Close();
        }
      }
    }

    public static IEnumerable<Control> All(Control control)
    {
      foreach (Control child in control.Controls)
      {
        yield return child;
        foreach (var inner in All(child))
        {
          yield return inner;
        }
      }
    }

    public static T Find<T>(Control control, string name) where T : Control
    {
      return (T)control.Controls.Find(name, true).Single();
    }

    public void Dispose()
    {
      timer.Stop();
      timer.Dispose();
      if (error != null)
      {
        throw new Exception("A dialog's answer failed: " + error.Message, error);
      }
    }
  }
}
