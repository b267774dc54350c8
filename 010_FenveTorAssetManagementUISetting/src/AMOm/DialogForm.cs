using System.Drawing;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.AMOm.Forms
{
	/// <summary>
	/// Base of the small edit dialogs the configurations page opens: labelled rows of controls and
	/// OK / Cancel buttons.
	/// </summary>
	public class DialogForm : Form
	{
		private int nextRowTop = 12;

		protected DialogForm(string caption)
		{
			Text = caption;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MaximizeBox = MinimizeBox = ShowInTaskbar = false;
			ClientSize = new Size(440, 60);
		}

		/// <summary>
		/// Adds a labelled row and returns its control, named as given.
		/// </summary>
		protected T AddRow<T>(string name, string label, T control) where T : Control
		{
			if (label != null)
				Controls.Add(new Label { Text = label, Location = new Point(12, nextRowTop + 3), Size = new Size(150, 15) });
			control.Name = name;
			control.Text = control.Text ?? string.Empty;
			control.Location = new Point(label != null ? 168 : 12, nextRowTop);
			control.Width = label != null ? 260 : 416;
			Controls.Add(control);
			nextRowTop += 27;
			return control;
		}

		/// <summary>
		/// Adds OK and Cancel below the rows.
		/// </summary>
		protected void AddButtons()
		{
			Button ok = new Button { Name = "okButton", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(272, nextRowTop + 8), Size = new Size(75, 23) };
			Button cancel = new Button { Name = "cancelButton", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(353, nextRowTop + 8), Size = new Size(75, 23) };
			Controls.Add(ok);
			Controls.Add(cancel);
			AcceptButton = ok;
			CancelButton = cancel;
			ClientSize = new Size(440, nextRowTop + 42);
		}

		protected static string NullIfEmpty(string text)
		{
			return string.IsNullOrEmpty(text) ? null : text;
		}

		protected static bool? ToNullable(CheckState state)
		{
			return state == CheckState.Indeterminate ? (bool?)null : state == CheckState.Checked;
		}

		protected static CheckState ToCheckState(bool? value)
		{
			return !value.HasValue ? CheckState.Indeterminate : value.Value ? CheckState.Checked : CheckState.Unchecked;
		}
	}
}
