using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace FenveTor.Tests
{
  /// <summary>
  /// Answers the windows the code under test opens, as a user would: a timer on the test's thread hands
  /// each new form to the answer registered for its type and closes the other modal ones (message boxes
  /// keep their text).
  /// </summary>
  sealed class ModalDialogs : IDisposable
  {
    readonly Timer timer = new Timer { Interval = 50 };
    readonly List<KeyValuePair<Type, Action<Form>>> answers = new List<KeyValuePair<Type, Action<Form>>>();
    readonly HashSet<Form> seen = new HashSet<Form>();

    /// <summary>The texts of the message boxes shown, in order.</summary>
    public readonly List<string> Messages = new List<string>();

    public ModalDialogs()
    {
      timer.Tick += Tick;
      timer.Start();
    }

    public ModalDialogs Answer<T>(Action<T> action) where T : Form
    {
      answers.Add(new KeyValuePair<Type, Action<Form>>(typeof(T), f => action((T)f)));
      return this;
    }

    void Tick(object sender, EventArgs e)
    {
      foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Visible && seen.Add(f)).ToList())
      {
        var answer = answers.FirstOrDefault(a => a.Key.IsInstanceOfType(form)).Value;
        if (answer != null)
        {
          answer(form);
        }
        else if (form.Modal)
        {
          // A message box keeps its text; another dialog nobody answers is named and closed.
          var text = form.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
          Messages.Add(text == null ? form.GetType().Name : (string)text.GetValue(form));
          form.Close();
        }
      }
    }

    /// <summary>The control of that name inside the control.</summary>
    public static T Find<T>(Control root, string name) where T : Control
    {
      return (T)root.Controls.Find(name, true).Single();
    }

    public void Dispose()
    {
      timer.Dispose();
    }
  }
}
