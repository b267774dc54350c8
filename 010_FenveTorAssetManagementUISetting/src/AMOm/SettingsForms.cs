/*
 * Dialogs that each edit one settings object of the maintenance-system link. Each constructor
 * fills its rows from the given object, or from a new default object when null is passed, then
 * adds OK and Cancel. The getter property builds a new settings object from the controls on every
 * read: empty text becomes null and an unparsable number becomes null. FilterForm and
 * AccountMappingForm have the presenter fill their drop-down lists, and both read the chosen id
 * back through FilterForm.Selected.
 */
using System;
using System.Windows.Forms;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UI.Settings.ApplicationLink;
using FenveTor.AssetManagement.UI.Settings.Common;

namespace FenveTor.AssetManagement.AMOm.Forms
{
	/// <summary>
	/// Edits one filter: the vault property, the object type of the maintenance system and its
	/// argument, the criteria, and the lookup details.
	/// </summary>
	public class FilterForm : DialogForm
	{
		/// <summary>
		/// The presenter is kept because the object type handler below calls it after the
		/// constructor has returned.
		/// </summary>
		private readonly IApplicationLinkFormPresenter presenter;
		private readonly ComboBox propertyComboBox, objectTypeComboBox, criteriaComboBox;
		private readonly TextBox argumentTextBox, significantCharactersTextBox, lookupQueryTextBox, siteSeparatorTextBox;
		private readonly CheckBox useSiteIdCheckBox, ignoreSiteIdCheckBox;

		public FilterForm(IApplicationLinkFormPresenter presenter, FilterSettings filter)
			: base("Filter")
		{
			if (presenter == null) throw new ArgumentNullException("presenter");
			this.presenter = presenter;
			// A null filter opens the dialog on default values, so every row below can read its
			// property without a null check.
			filter = filter ?? new FilterSettings();

			propertyComboBox = AddRow("propertyComboBox", "Vault property:", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
			objectTypeComboBox = AddRow("objectTypeComboBox", "Object type:", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
			argumentTextBox = AddRow("argumentTextBox", "Argument:", new TextBox { Text = filter.Argument });
			criteriaComboBox = AddRow("criteriaComboBox", "Criteria:", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
			significantCharactersTextBox = AddRow("significantCharactersTextBox", "Significant characters:", new TextBox { Text = filter.SignificantCharactersCount.ToString() });
			lookupQueryTextBox = AddRow("lookupQueryTextBox", "Lookup query:", new TextBox { Text = filter.LookupQuery });
			// A null label makes the check box a full-width row at x 12. ToCheckState maps null to
			// Indeterminate, so "not set" survives a round trip through the getter.
			useSiteIdCheckBox = AddRow("useSiteIdCheckBox", null, new CheckBox { Text = "Use the site ID", ThreeState = true, CheckState = ToCheckState(filter.UseSiteId) });
			ignoreSiteIdCheckBox = AddRow("ignoreSiteIdCheckBox", null, new CheckBox { Text = "Ignore the site ID", ThreeState = true, CheckState = ToCheckState(filter.IgnoreSiteId) });
			siteSeparatorTextBox = AddRow("siteSeparatorTextBox", "Site separator:", new TextBox { Text = filter.SiteSeparator });
			AddButtons();

			// The three lists are handed to the presenter together with the filter's current
			// values; until that happens the combo boxes are empty and Selected returns the
			// default.
			presenter.SetPropertySelector(propertyComboBox, filter.MeridianProperty, true);
			presenter.SetApplicationObjectTypeSelector(objectTypeComboBox, filter.ObjectType, true);
			presenter.SetFilterCriteriaSelector(criteriaComboBox, filter.Criteria, true);
			// A chosen object type proposes its argument (its id field in the maintenance system).
			objectTypeComboBox.SelectionChangeCommitted += (sender, e) =>
			{
				// With no selection the presenter is not asked, and the argument text stays as it
				// is.
				string objectType = Selected<string>(objectTypeComboBox);
				string argument = objectType == null ? null : presenter.FilterArgumentByApplicationObjectType(objectType);
				// Null from the presenter keeps whatever argument the user typed; any other value
				// replaces it.
				if (argument != null)
					argumentTextBox.Text = argument;
			};
		}

		public FilterSettings Filter
		{
			get
			{
				// ushort.TryParse accepts surrounding whitespace, so " 12 " gives 12, while "abc",
				// "-1" or "70000" give null. NullIfEmpty does not trim, so whitespace-only text is
				// kept in the other fields.
				ushort count;
				return new FilterSettings(
					Selected<MeridianPropertyId>(propertyComboBox),
					Selected<string>(objectTypeComboBox),
					NullIfEmpty(argumentTextBox.Text),
					ushort.TryParse(significantCharactersTextBox.Text, out count) ? count : (ushort?)null,
					Selected<string>(criteriaComboBox),
					NullIfEmpty(lookupQueryTextBox.Text),
					ToNullable(useSiteIdCheckBox.CheckState),
					ToNullable(ignoreSiteIdCheckBox.CheckState),
					NullIfEmpty(siteSeparatorTextBox.Text));
			}
		}

		/// <summary>
		/// The result is default(IdT) when nothing is selected or when the selected item is not a
		/// DisplayableItem&lt;IdT&gt;; for string this is null.
		/// </summary>
		internal static IdT Selected<IdT>(ComboBox comboBox)
		{
			DisplayableItem<IdT> item = comboBox.SelectedItem as DisplayableItem<IdT>;
			return item != null ? item.Id : default(IdT);
		}
	}

	/// <summary>
	/// Edits one account mapping: the vault user and the user and password in the maintenance system.
	/// </summary>
	public class AccountMappingForm : DialogForm
	{
		private readonly ComboBox meridianUserComboBox;
		private readonly TextBox userTextBox, passwordTextBox;

		public AccountMappingForm(IApplicationLinkFormPresenter presenter, AccountMappingSettings mapping)
			: base("Account mapping")
		{
			// The presenter is checked before any row is built and is used only in this
			// constructor.
			if (presenter == null) throw new ArgumentNullException("presenter");
			mapping = mapping ?? new AccountMappingSettings();
			meridianUserComboBox = AddRow("meridianUserComboBox", "Vault user:", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
			userTextBox = AddRow("userTextBox", "System user:", new TextBox { Text = mapping.User });
			// The password is masked on screen and is read back as typed; empty text becomes null
			// through NullIfEmpty.
			passwordTextBox = AddRow("passwordTextBox", "System password:", new TextBox { Text = mapping.Password, UseSystemPasswordChar = true });
			AddButtons();
			presenter.SetMeridianUserSelector(meridianUserComboBox, mapping.MeridianUser, true);
		}

		public AccountMappingSettings Mapping
		{
			get { return new AccountMappingSettings(FilterForm.Selected<string>(meridianUserComboBox), NullIfEmpty(userTextBox.Text), NullIfEmpty(passwordTextBox.Text)); }
		}
	}

	/// <summary>
	/// Edits one output device: the device and its name.
	/// </summary>
	public class OutputDeviceForm : DialogForm
	{
		private readonly TextBox deviceTextBox, nameTextBox;

		public OutputDeviceForm(OutputDeviceSettings device)
			: base("Output device")
		{
			// A null device opens the dialog with default values.
			device = device ?? new OutputDeviceSettings();
			deviceTextBox = AddRow("deviceTextBox", "Device:", new TextBox { Text = device.Device });
			nameTextBox = AddRow("nameTextBox", "Name:", new TextBox { Text = device.Name });
			AddButtons();
		}

		public OutputDeviceSettings Device
		{
			get { return new OutputDeviceSettings(NullIfEmpty(deviceTextBox.Text), NullIfEmpty(nameTextBox.Text)); }
		}
	}

	/// <summary>
	/// Edits one output driver: the file extensions it prints, its program id and options.
	/// </summary>
	public class OutputDriverForm : DialogForm
	{
		private readonly TextBox fileExtensionsTextBox, programIdTextBox, optionsTextBox;

		public OutputDriverForm(OutputDriverSettings driver)
			: base("Output driver")
		{
			// A null driver opens the dialog with default values; the getter returns null for each
			// field left empty.
			driver = driver ?? new OutputDriverSettings();
			fileExtensionsTextBox = AddRow("fileExtensionsTextBox", "File extensions:", new TextBox { Text = driver.FileExtensions });
			programIdTextBox = AddRow("programIdTextBox", "Program ID:", new TextBox { Text = driver.ProgramId });
			optionsTextBox = AddRow("optionsTextBox", "Options:", new TextBox { Text = driver.Options });
			AddButtons();
		}

		public OutputDriverSettings Driver
		{
			get { return new OutputDriverSettings(NullIfEmpty(fileExtensionsTextBox.Text), NullIfEmpty(programIdTextBox.Text), NullIfEmpty(optionsTextBox.Text)); }
		}
	}

	/// <summary>
	/// Edits one column of the RWO list: its name, header and width.
	/// </summary>
	public class RWOColumnForm : DialogForm
	{
		private readonly TextBox nameTextBox, headerTextBox, widthTextBox;

		public RWOColumnForm(RwoColumn column)
			: base("RWO column")
		{
			// A null column opens the dialog with default values; the width shows as the text form
			// of that default.
			column = column ?? new RwoColumn();
			nameTextBox = AddRow("nameTextBox", "Column:", new TextBox { Text = column.Name });
			headerTextBox = AddRow("headerTextBox", "Header:", new TextBox { Text = column.Header });
			widthTextBox = AddRow("widthTextBox", "Width:", new TextBox { Text = column.Width.ToString() });
			AddButtons();
		}

		public RwoColumn Column
		{
			get
			{
				ushort width;
				// "80" gives 80; empty text, or text that is not a ushort, gives a null width.
				return new RwoColumn(NullIfEmpty(nameTextBox.Text), NullIfEmpty(headerTextBox.Text), ushort.TryParse(widthTextBox.Text, out width) ? width : (ushort?)null);
			}
		}
	}
}
