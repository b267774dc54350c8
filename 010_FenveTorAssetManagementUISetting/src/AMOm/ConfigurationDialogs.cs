using System.Windows.Forms;
using FenveTor.AssetManagement.AMOm.Forms;

namespace FenveTor.AssetManagement.AMOm
{
	/// <summary>
	/// Asks for the name of a new configuration; the proposed name is filled in.
	/// </summary>
	public class CreateConfigurationDialog : DialogForm
	{
		private readonly TextBox nameTextBox;

		public CreateConfigurationDialog(string proposedName)
			: base("New configuration")
		{
			nameTextBox = AddRow("nameTextBox", "Name:", new TextBox { Text = proposedName });
			AddButtons();
		}

		public string NewName
		{
			get { return nameTextBox.Text.Trim(); }
		}
	}

	/// <summary>
	/// Asks for the new name of a configuration; the current name is filled in.
	/// </summary>
	public class RenameConfigurationDialog : DialogForm
	{
		private readonly TextBox nameTextBox;

		public RenameConfigurationDialog(string currentName)
			: base("Rename configuration")
		{
			nameTextBox = AddRow("nameTextBox", "New name:", new TextBox { Text = currentName });
			AddButtons();
		}

		public string NewName
		{
			get { return nameTextBox.Text.Trim(); }
		}
	}
}
