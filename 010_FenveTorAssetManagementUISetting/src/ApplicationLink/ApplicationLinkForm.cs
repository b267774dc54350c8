/*
 * Edits named application-link configurations through a presenter that owns them. At data
 * initialization the presenter is set up and the configuration combo box is filled from its set
 * names. Choosing an entry asks the presenter to select that set, which becomes `@set`, and
 * `TuneForSet` binds the controls to it. The five grids are bound straight to the set's lists, so
 * the add, edit and remove dialogs change those lists in place. System, database, connection,
 * import and reference values stay in the controls until `UpdateSet` rebuilds them into `@set` and
 * copies everything into the set the presenter passes. The page events then run validation with
 * user confirmation, apply, release, and read-only toggling.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Text;

using FenveTor.AssetManagement.AMOm;
using FenveTor.AssetManagement.AMOm.Forms;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Design;

using log4net;
using ADODB;
using FenveTor.AssetManagement.Common;
using System.Drawing;
using System.ComponentModel;

namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
	[System.Runtime.InteropServices.ComVisible(false)]
	public partial class ApplicationLinkForm : BCExtensionPageControl, IForm<ApplicationLinkSet>
	{
		/// <summary>
		/// Used only when applying the data fails in `ApplicationLinkForm_DataValidated`, so a save
		/// error is logged even if the user chooses not to rethrow it.
		/// </summary>
		private readonly static ILog logger = LogManager.GetLogger(typeof(ApplicationLinkForm));
		/// <summary>
		/// Never null after the constructor. It supplies the set names, the current set, the
		/// selector contents, the validation and the apply, create, rename and remove operations.
		/// </summary>
		private IApplicationLinkFormPresenter presenter = null;
		/// <summary>
		/// The configuration now shown, taken from `presenter.Set` after a successful `SelectSet`,
		/// and null while nothing is selected. Its list properties are the very objects the grids
		/// are bound to, so grid edits change this set directly.
		/// </summary>
		private FenveTor.AssetManagement.Settings.ApplicationLink.ApplicationLinkSet @set = null;
		/// <summary>
		/// Конструктор.
		/// </summary>
		/// <exception cref="System.ArgumentNullException">'presenter' parameter is null.</exception>
		public ApplicationLinkForm(IApplicationLinkFormPresenter presenter)
		{
			// Runs before the null check so all controls exist and the designer's event
			// subscriptions are in place even if the constructor then throws.
			InitializeComponent();

			if (presenter == null)
			{
				throw new System.ArgumentNullException("presenter", "'presenter' parameter is null.");
			}
			this.presenter = presenter;
			// The presenter calls `UpdateSet` through this event when it needs the form's current
			// values pushed into a set object it supplies.
			this.presenter.SetUpdating += new SetUpdatingEventHandler<ApplicationLinkSet>((this as IForm<ApplicationLinkSet>).UpdateSet);

			// With automatic columns off, each grid shows only its designer columns, which map to
			// the item properties by `DataPropertyName`. Without this, binding a `List<T>` would
			// add a column for every public property of the item type.
			this.filtersGridView.AutoGenerateColumns = false;
			this.outputDevicesGridView.AutoGenerateColumns = false;
			this.outputDriversGridView.AutoGenerateColumns = false;
			this.rwoColumnsGridView.AutoGenerateColumns = false;
			this.accountMappingsGridView.AutoGenerateColumns = false;
		}

		/// <summary>
		/// Реализация IForm{ApplicationLinkSet}.UpdateSet
		/// </summary>
		void IForm<ApplicationLinkSet>.UpdateSet(FenveTor.AssetManagement.Settings.ApplicationLink.ApplicationLinkSet set)
		{
			try
			{
				// If no configuration is selected here, or the caller passes null, nothing is
				// copied and the caller's set keeps its values.
				if ((set != null) && (this.@set != null))
				{
					// These calls move the values still held only in the controls into `@set`. The
					// lists need no such step because the grids edit them in place.
					this.UpdateSystem();
					this.UpdateDBSettings();
					this.UpdateConnectionSettings();
					this.UpdateImport();
					this.UpdateDisplayReferences();

					set.Name = this.@set.Name;
					set.System = this.@set.System;
					set.DB = this.@set.DB;
					set.Connection = this.@set.Connection;
					set.Import = this.@set.Import;
					// Each list is copied into a new `List` so the target set and the grids do not
					// share one list object, and later adds or removes in the form leave the
					// target's list alone. The items in it are still the same objects. A null list
					// stays null.
					set.AccountMappings = (this.@set.AccountMappings == null) ? null : new List<AccountMappingSettings>(this.@set.AccountMappings);
					set.ReferenceTypes = (this.@set.ReferenceTypes == null) ? null : new List<FenveTor.AssetManagement.Settings.Common.MeridianReferenceTypeDisplayId>(this.@set.ReferenceTypes);
					set.RwoColumns = (this.@set.RwoColumns == null) ? null : new List<RwoColumn>(this.@set.RwoColumns);
					set.Filters = (this.@set.Filters == null) ? null : new List<FilterSettings>(this.@set.Filters);
					set.OutputDevices = (this.@set.OutputDevices == null) ? null : new List<OutputDeviceSettings>(this.@set.OutputDevices);
					set.OutputDrivers = (this.@set.OutputDrivers == null) ? null : new List<OutputDriverSettings>(this.@set.OutputDrivers);
				}
			}
			catch (System.Exception e){
        // The error is reported but not rethrown, so the caller's set may be left partly filled
        // when one of the steps above fails.
        MessageBox.Show(
          ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_SetUpdatingFailed, e),
          AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
		}

		private void ApplicationLinkForm_ReadOnlyChanged(object sender, EventArgs e)
		{
			// The recursive walk is snapshotted with `ToList` before any control is changed.
			// Entering read-only disables every button. Leaving it re-enables only buttons with an
			// empty `Tag`: the new, rename, remove-configuration, test and URL buttons. Buttons
			// tagged "1" act on a selection and stay as they are until the matching `Tune…Buttons`
			// method runs on the next selection change. For example, with `ReadOnly` false and
			// `Tag` "1", the condition is false and `Enabled` is untouched.
			foreach (Control control in GetControls(this).ToList())
			{
				// The configuration selector is skipped so other configurations can still be
				// browsed in read-only mode.
				if (control != configurationNameComboBox)
				{
					if (control is System.Windows.Forms.Button)
					{
						if (this.ReadOnly || String.IsNullOrEmpty(control.Tag as String))
							control.Enabled = !this.ReadOnly;
					}
					else if (control is DataGridView)
					{
						// Grids are not disabled. Only their background, grid lines and cell
						// colors switch to grey in read-only mode and back to the designer's
						// colors otherwise.
						DataGridView dataGridView = (control as DataGridView);

						dataGridView.BackgroundColor = (this.ReadOnly) ? SystemColors.Control : SystemColors.Window;
						dataGridView.GridColor = (this.ReadOnly) ? SystemColors.GrayText : SystemColors.ControlLight;
						dataGridView.DefaultCellStyle.BackColor = (this.ReadOnly) ? SystemColors.Control : SystemColors.Window;
						dataGridView.DefaultCellStyle.ForeColor = (this.ReadOnly) ? SystemColors.GrayText : SystemColors.ControlText;
					}
					else if (control is System.Windows.Forms.TextBox
					  || control is System.Windows.Forms.ListView
					  || control is System.Windows.Forms.CheckBox
					  || control is System.Windows.Forms.ComboBox)
					{
						// Panels, labels, tab pages and group boxes are not in this list, so they
						// keep their enabled state.
						control.Enabled = !this.ReadOnly;
					}
				}
			}
		}

		private void ApplicationLinkForm_DataInitialize(object sender, InitializeEventArgs e)
		{
			try
			{
				// Must run before the refresh below, because the set names used to fill the
				// selector come from the presenter.
				this.presenter.Initialize(this);

				// Prefers the default configuration name. If it is absent,
				// `RefreshApplicationLinkList` falls back to the first entry.
				this.RefreshApplicationLinkList(AssetManagement_UI_Settings.ApplicationLinkForm_DefaultConfigurationName);
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataInitializeFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Reports, as a single warning box, any messages the presenter collected while loading the
		/// settings. Nothing is shown when there are none.
		/// </summary>
		private void ApplicationLinkForm_Shown(object sender, PageShowEventArgs e)
		{
			/// проверим - были ли ошибки и информировать пользователя о них;
			string[] errors = this.presenter.SetLoadingMessages;
			if ((errors != null) && (0 < errors.Length))
			{
				StringBuilder message = new StringBuilder(AssetManagement_UI_Settings.ApplicationLinkForm_WarningMsg_SettingsLoadingFailed);
				foreach (string error in errors)
				{
					message.AppendLine(error);
				}
				MessageBox.Show(message.ToString(), AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		private void ApplicationLinkForm_DataValidating(object sender, PageDataValidateEventArgs e)
		{
			try
			{
				string[] errors = null;
				// `Cancel` starts as the inverse of the presenter's verdict. The user may then
				// override a failed validation below.
				e.Cancel = !this.presenter.Validate(this, out errors);

				if (e.Cancel)
				{
					StringBuilder question = new StringBuilder(AssetManagement_UI_Settings.ApplicationLinkForm_DataValidation_ErrorMsg);
					if ((errors != null) && (0 < errors.Length))
					{
						question.AppendLine();
						foreach (string error in errors)
						{
							// Errors are indented with a tab only when there is more than one. One
							// error is printed flush under the header, while three errors become
							// three tab-indented lines.
							if (1 < errors.Length)
								question.Append("\t");
							question.AppendLine(error);
						}
					}
					question.AppendLine();
					question.AppendLine(AssetManagement_UI_Settings.ApplicationLinkForm_DataValidation_ApplyConfirmationRequest);

					// Pressing OK accepts the invalid data, so `Cancel` becomes false and the
					// loading-message check below still runs. Any other answer keeps the page from
					// saving.
					e.Cancel = (DialogResult.OK != MessageBox.Show(question.ToString(), AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning));

					// `HandleError` is raised together with `Cancel` each time this handler blocks
					// the save: when the user declines here, declines the loading warning below,
					// or an exception occurs.
					if (e.Cancel)
						e.HandleError = true;
				}

				// Even data that passed validation, or was accepted by the user, gets a second
				// confirmation when loading produced messages, since the saved data may then not
				// match what was stored.
				if (!e.Cancel)
				{
					string[] loadingErrors = this.presenter.SetLoadingMessages;
					if ((loadingErrors != null) && (0 < loadingErrors.Length))
					{
						StringBuilder message = new StringBuilder(AssetManagement_UI_Settings.ApplicationLinkForm_WarningMsg_ValidationDataCorruptedDuringLoading);
						foreach (string error in loadingErrors)
						{
							message.AppendLine(error);
						}

						e.Cancel = (DialogResult.OK != MessageBox.Show(message.ToString(), AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning));

						if (e.Cancel)
							e.HandleError = true;
					}
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataValidationFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);

				// Any exception during validation always blocks the save.
				e.Cancel = true;
				e.HandleError = true;
			}
		}

		private void ApplicationLinkForm_DataValidated(object sender, EventArgs e)
		{
			try
			{
				// Runs only after validation has let the data through. Saving failures are handled
				// below rather than left to propagate unchanged.
				this.presenter.Apply(this, true);
			}
			catch (System.Exception ex)
			{
				logger.Error(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataSavingFailed, ex);
				// After logging, the user decides. Yes rethrows the failure wrapped in an
				// `AssetManagementException` so the host sees it. No swallows it, leaving only the
				// log entry.
				if (DialogResult.Yes == MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataSavingFailed, AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataSavingFailed_Question, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle,
					MessageBoxButtons.YesNo,
					MessageBoxIcon.Error))
					throw new AssetManagementException(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataSavingFailed, ex);
			}
		}

		private void ApplicationLinkForm_DataRelease(object sender, EventArgs e)
		{
			try
			{
				// The presenter is released first, then the controls are unbound and emptied. If
				// release throws, `ClearControls` is skipped and the error is shown.
				this.presenter.Release(this);
				this.ClearControls();
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_DataReleasingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
		}
		# region функции вспомогательные для работы с UI

		/// <summary>
		/// Yields every descendant depth-first, each parent before its children. For example,
		/// `tabDatabase` yields `splitContainer1`, then that container's panels and their group
		/// boxes, before reaching `panel1`.
		/// </summary>
		private static IEnumerable<Control> GetControls(Control parent)
		{
			foreach (Control control in parent.Controls)
			{
				yield return control;

				foreach (Control c in GetControls(control))
				{
					yield return c;
				}
			}
		}
		/// <summary>
		/// Rebuilds the selector from the presenter's names and selects one of them. Setting
		/// `SelectedIndex` raises `SelectedIndexChanged`, so
		/// `configurationNameComboBox_SelectedValueChanged` loads and binds the chosen set.
		/// </summary>
		private void RefreshApplicationLinkList(string preferableNameForSelection)
		{
			List<string> setNames = presenter.SetNames;

			configurationNameComboBox.Items.Clear();
			foreach (string item in setNames)
			{
				configurationNameComboBox.Items.Add(item);
			}

			// Clears the current set before reselecting, so no stale set stays in use if no entry
			// can be selected.
			@set = null;
			// `IndexOf` needs an exact string match. With names "A" and "Default", preferring
			// "Default" gives index 1. A name not in the list gives 0. An empty list gives -1,
			// which goes through the handler's empty-selection branch.
			int selectedConfigurationIndex = this.configurationNameComboBox.Items.IndexOf(preferableNameForSelection);
			configurationNameComboBox.SelectedIndex = (selectedConfigurationIndex >= 0) ? selectedConfigurationIndex : (0 < configurationNameComboBox.Items.Count) ? 0 : -1;
		}
		private void TuneForSet()
		{
			if (@set == null)
			{
				this.ClearControls();
				return;
			}

			// The presenter fills both system combo boxes and sets their data sources. The next
			// lines read the version combo's data source as a `BindingSource`, so that is the type
			// the presenter has to supply.
			presenter.SetSystemSelectors(this.applicationNameComboBox, this.applicationVersionComboBox, @set.System);
			SetApplicationVersionComboBoxVisibility();
			(this.applicationVersionComboBox.DataSource as System.Windows.Forms.BindingSource).ListChanged += new System.ComponentModel.ListChangedEventHandler(this.applicationVersionComboBoxBindingSource_ListChanged);

			// The grids are bound to the set's own lists, so a null list shows an empty grid and
			// adding later requires creating the list first, as the Create methods do.
			this.filtersGridView.DataSource = @set.Filters;

			this.outputDevicesGridView.DataSource = @set.OutputDevices;
			this.outputDriversGridView.DataSource = @set.OutputDrivers;

			presenter.SetDocumentTypeSelector(
				importDocumentTypeComboBox,
				(@set.Import == null) ? null : @set.Import.DocumentType,
				true);
			// Import text fields are emptied when the set has no import part, so values from the
			// previously shown set do not remain.
			if (@set.Import != null)
			{
				this.importUploadHandlerTextBox.Text = @set.Import.UploadHandler;
				this.importPathTextBox.Text = @set.Import.Path;
			}
			else
			{
				this.importUploadHandlerTextBox.Text = null;
				this.importPathTextBox.Text = null;
			}

			presenter.SetReferenceTypeSelector(referencesListView, @set.ReferenceTypes);

			if (@set.DB != null)
			{
				this.dbConnectionStringTextBox.Text = @set.DB.ConnectionString;
				this.dbPasswordTextBox.Text = @set.DB.Password;
			}
			else
			{
				this.dbConnectionStringTextBox.Text = null;
				this.dbPasswordTextBox.Text = null;
			}

			if (@set.Connection != null)
			{
				this.connectionRootUrlTextBox.Text = @set.Connection.RootUrl;
				this.connectionObjectSiteSeparatorTextBox.Text = @set.Connection.ObjectSiteSeparator;
				// Missing flags default to "don't use object/site separator" and "use document
				// properties", the same states `ClearControls` sets. Changing `Checked` raises
				// `CheckedChanged`, which re-applies the connection panel's visibility.
				this.connectionUseObjectSiteSeparatorCheckBox.Checked = @set.Connection.UseObjectSiteSeparator ?? false;
				this.useDocumentsPropertiesCheckBox.Checked = @set.Connection.UseDocumentsProperties ?? true;
			}
			else
			{
				this.connectionRootUrlTextBox.Text = null;
				this.connectionObjectSiteSeparatorTextBox.Text = null;
				this.connectionUseObjectSiteSeparatorCheckBox.Checked = false;
				this.useDocumentsPropertiesCheckBox.Checked = true;
			}

			this.rwoColumnsGridView.DataSource = @set.RwoColumns;

			this.accountMappingsGridView.DataSource = @set.AccountMappings;
		}
		/// <summary>
		/// Unbinds and empties every control. The `ListChanged` handler is removed before the
		/// version combo's data source is dropped, so the old `BindingSource` no longer calls back
		/// into this form.
		/// </summary>
		private void ClearControls()
		{
			if (applicationVersionComboBox.DataSource is System.Windows.Forms.BindingSource)
			{
				(applicationVersionComboBox.DataSource as System.Windows.Forms.BindingSource).ListChanged -= new System.ComponentModel.ListChangedEventHandler(this.applicationVersionComboBoxBindingSource_ListChanged);
			}
			// A chained assignment: every data source listed, down to the document type selector,
			// receives null.
			this.applicationVersionComboBox.DataSource =
			this.applicationNameComboBox.DataSource =
			this.filtersGridView.DataSource =
			this.outputDevicesGridView.DataSource =
			this.outputDriversGridView.DataSource =
      
			this.importDocumentTypeComboBox.DataSource = null;
			this.importUploadHandlerTextBox.Text =
			this.importPathTextBox.Text = null;

			// Removes the list view's data bindings.
			this.referencesListView.DataBindings.Clear();

			this.dbConnectionStringTextBox.Text =
			this.dbPasswordTextBox.Text = null;

			this.connectionRootUrlTextBox.Text = null;
			// `SetConnectionVisibilityAndEnabling` is called explicitly because `CheckedChanged`
			// fires only when the value actually changes. If the box was already checked, no event
			// would update the connection panel.
			this.useDocumentsPropertiesCheckBox.Checked = true;
			this.SetConnectionVisibilityAndEnabling();
			this.connectionUseObjectSiteSeparatorCheckBox.Checked = false;
			this.connectionObjectSiteSeparatorTextBox.Text = null;

			this.rwoColumnsGridView.DataSource = null;

			this.accountMappingsGridView.DataSource = null;
		}

		private void btnUp_Click(object sender, EventArgs e)
		{

		}

		private void btnDown_Click(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Reads the combo box's selected `DisplayableItem&lt;IdT&gt;` and returns its id. If
		/// nothing is selected, or the item is of another type, the result is `default(IdT)`.
		/// Because `IdT` derives from a class, that default is null.
		/// </summary>
		private void Update<IdT>(ref IdT value, System.Windows.Forms.ComboBox comboBox) where IdT : MeridianObjectId
		{
			FenveTor.AssetManagement.UI.Settings.Common.DisplayableItem<IdT> item = comboBox.SelectedItem as FenveTor.AssetManagement.UI.Settings.Common.DisplayableItem<IdT>;
			value = (item != null) ? item.Id : default(IdT);
		}
		/// <summary>
		/// Показывает диалог создания новой конфигурации, в случае успешного завершения - добавляет конфигурацию в список.
		/// </summary>
		private void CreateNewConfiguration()
		{
			if (this.ReadOnly)
				return;

			// Create, rename, filter, device, driver, column and mapping dialogs all follow this
			// pattern: keep the cursor, show a wait cursor, disable the form while the dialog is
			// open, and restore both in `finally` even after an error.
			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				// Finds a free default name: the template, then template_0, template_1 and so on.
				// If the template and template_0 both exist, the first check moves to template_0
				// (index 1), the second to template_1 (index 2), and template_1 is offered.
				string currentName = AssetManagement_UI_Settings.ApplicationLinkForm_NewConfigurationNameTemplate;
				int addingIndex = 0;
				while (this.configurationNameComboBox.Items.IndexOf(currentName) >= 0)
				{
					currentName = AssetManagement_UI_Settings.ApplicationLinkForm_NewConfigurationNameTemplate + "_" + addingIndex.ToString();
					++addingIndex;
				}

				CreateConfigurationDialog dialog = new CreateConfigurationDialog(currentName);
				// After a rejected name the same dialog is shown again so the user can correct it.
				// Cancel ends the loop without creating anything.
				while (dialog.ShowDialog() == DialogResult.OK)
				{
					string[] errors;
					if (!this.presenter.CreateNewSet(dialog.NewName, out errors)) //имя уже занято или задано недопустимо;
					{
						StringBuilder message = new StringBuilder(string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_CannotCreateNewConfiguration, dialog.NewName));
						message.AppendLine();
						foreach (string error in errors)
						{
							if (1 < errors.Length)
								message.Append("\t");
							message.AppendLine(error);
						}
						message.AppendLine();

						MessageBox.Show(
							message.ToString(),
							dialog.Text,
							MessageBoxButtons.OK,
							MessageBoxIcon.Error);
					}
					else
					{
						// `Items.Add` returns the new item's index. Selecting it raises
						// `SelectedIndexChanged`, and the handler asks the presenter for the set
						// just created.
						this.configurationNameComboBox.SelectedIndex = this.configurationNameComboBox.Items.Add(dialog.NewName);
						break;
					}
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NewConfigurationAddingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_ConfigurationsChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		/// <summary>
		/// Переименовывает выделенную в данный момент конфигурацию.
		/// </summary>
		private void RenameConfiguration()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				string currentName = this.configurationNameComboBox.SelectedItem as string;
				RenameConfigurationDialog dialog = new RenameConfigurationDialog(currentName);
				// The loop also ends when the user confirms the unchanged name, since renaming to
				// the same name does nothing.
				while ((dialog.ShowDialog() == DialogResult.OK) && (dialog.NewName != currentName))
				{
					string[] errors;
					// Only checks the name. The rename itself is done by setting `@set.Name` and
					// swapping the list entry below.
					if (!this.presenter.NewSetNameIsValid(dialog.NewName, out errors)) //имя уже занято или задано недопустимо;
					{
						StringBuilder message = new StringBuilder(string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_ConfigurationNameIsNotValid, dialog.NewName));
						message.AppendLine();
						foreach (string error in errors)
						{
							message.Append("\t");
							message.AppendLine(error);
						}
						message.AppendLine();

						MessageBox.Show(
							message.ToString(),
							dialog.Text,
							MessageBoxButtons.OK,
							MessageBoxIcon.Error);
					}
					else
					{
						@set.Name = dialog.NewName;
						this.configurationNameComboBox.BeginUpdate();
						try
						{
							// The set already carries the new name before its list item is
							// swapped. Selecting the added item asks the presenter for a set by
							// that name. The break still runs EndUpdate in the finally block.
							// Mono raises SelectedIndexChanged when the selected item is removed, which would
							// drop the renamed set; the handler is kept off for the removal.
							this.configurationNameComboBox.SelectedIndexChanged -= this.configurationNameComboBox_SelectedValueChanged;
							this.configurationNameComboBox.Items.RemoveAt(this.configurationNameComboBox.SelectedIndex);
							this.configurationNameComboBox.SelectedIndexChanged += this.configurationNameComboBox_SelectedValueChanged;
							this.configurationNameComboBox.SelectedIndex = this.configurationNameComboBox.Items.Add(dialog.NewName);
							break;
						}
						finally
						{
							this.configurationNameComboBox.EndUpdate();
						}
					}
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_ConfigurationRenamingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_ConfigurationsChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		/// <summary>
		/// Удаляет выделенную в данный момент конфигурацию.
		/// </summary>
		private void RemoveConfiguration()
		{
			if (this.ReadOnly)
				return;

			try
			{
				// The second button, Cancel, is the default, so pressing Enter does not delete the
				// configuration.
				if (DialogResult.OK == MessageBox.Show(
					string.Format(
					AssetManagement_UI_Settings.ApplicationLinkForm_DeleteConfigurationDialog_Message,
					this.configurationNameComboBox.SelectedItem as string),
					AssetManagement_UI_Settings.ApplicationLinkForm_DeleteConfigurationDialog_Caption,
					MessageBoxButtons.OKCancel,
					MessageBoxIcon.Question,
					MessageBoxDefaultButton.Button2))
				{
					// The presenter removes its own current set, so this relies on the selector's
					// entry being the set the presenter last selected. The list is then rebuilt
					// and the default configuration, or the first one, is selected.
					this.presenter.RemoveCurrentSet();
					@set = null;
					this.RefreshApplicationLinkList(AssetManagement_UI_Settings.ApplicationLinkForm_DefaultConfigurationName);
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_ConfigurationRemovingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_ConfigurationsChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Edit and remove need at least one selected row. Remove-all needs at least one row. All
		/// three stay disabled in read-only mode.
		/// </summary>
		private void TuneFilterButtons()
		{
			this.editFilterButton.Enabled =
			this.removeFilterButton.Enabled =
				(!this.ReadOnly && (0 < this.filtersGridView.SelectedRows.Count));
			this.removeAllFiltersButton.Enabled =
					(!this.ReadOnly && (0 < this.filtersGridView.Rows.Count));
		}
		private void CreateNewFilter()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				// The dialog starts from a new, empty filter and receives the presenter, which it
				// may use to offer choices.
				FilterForm dialog = new FilterForm(this.presenter, new FilterSettings());
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					// The set's list is created on first use. The grid was bound to null until
					// now, which is why it is rebound below.
					if (this.@set.Filters == null)
						this.@set.Filters = new List<FilterSettings>();
					this.@set.Filters.Add(dialog.Filter);

					// A plain `List<T>` raises no change notifications, so the grid is detached
					// and rebound to show the added item.
					this.filtersGridView.DataSource = null;
					this.filtersGridView.DataSource = this.@set.Filters;
					this.filtersGridView.ClearSelection();
					// The new item was appended, so it is the last row. With three filters after
					// the add, row 2 is selected.
					this.filtersGridView.Rows[this.@set.Filters.Count - 1].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NewFilterAddingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_FilterChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		private void EditFilter()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				if (0 >= this.filtersGridView.SelectedRows.Count)
				{
					MessageBox.Show(
						AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NoFilterSelected,
						AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_FilterChanging,
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
					return;
				}
				// Only the first selected row is edited, even when several are selected.
				int selectedRowIndex = this.filtersGridView.SelectedRows[0].Index;
				FilterForm dialog = new FilterForm(this.presenter, this.@set.Filters[selectedRowIndex]);
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					// The old item is replaced by the dialog's result at the same index, so the
					// filter order is kept. The same row is then selected again.
					this.@set.Filters.RemoveAt(selectedRowIndex);
					this.@set.Filters.Insert(selectedRowIndex, dialog.Filter);

					this.filtersGridView.ClearSelection();
					this.filtersGridView.Rows[selectedRowIndex].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_FilterEditingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_FilterChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		/// <summary>
		/// Удаляет выделенные в DataGridView элементы из DataSource.
		/// </summary>
		/// <typeparam name="ItemT">Тип по которому инстацировается List, который сидит в DataGridView</typeparam>
		/// <param name="grid"></param>
		/// <param name="subjectType"></param>
		private void RemoveSelectedRowsFromDataSourceList<ItemT>(DataGridView grid, string subjectType)
		{
			if (this.ReadOnly)
				return;

			try
			{
				// Nothing happens when the grid is not bound to a `List<ItemT>`, for example when
				// the set's list is null.
				List<ItemT> dataSource = grid.DataSource as List<ItemT>;
				if (dataSource == null)
					return;

				if (0 >= grid.SelectedRows.Count)
				{
					MessageBox.Show(
						AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NoItemsSelected,
						AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RemovingSelectedItems,
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
					return;
				}
				// `subjectType` is formatted into both the message and the caption. The second
				// button, Cancel, is the default.
				if (DialogResult.OK != MessageBox.Show(this,
					string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message, subjectType),
					string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Caption, subjectType),
					MessageBoxButtons.OKCancel,
					MessageBoxIcon.Question,
					MessageBoxDefaultButton.Button2))
					return;

				List<int> indexes = new List<int>();
				foreach (DataGridViewRow row in grid.SelectedRows)
					indexes.Add(row.Index);
				// `SelectedRows` can come in any order. Sorting ascending and removing from the
				// highest index down keeps the remaining indices valid. With rows 3 and 1 selected
				// in [a, b, c, d], d is removed first, then b, leaving [a, c].
				indexes.Sort();

				for (int index = indexes.Count - 1; 0 <= index; --index)
					dataSource.RemoveAt(indexes[index]);

				// Rebinding makes the grid drop the removed rows, since the list does not notify
				// it of changes.
				grid.DataSource = null;
				grid.DataSource = dataSource;
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_RemoveSelectedItemsFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RemovingSelectedItems,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
		}
		/// <summary>
		/// Удаляет ВСЕ элементы из DataSource.
		/// </summary>
		/// <typeparam name="ItemT">Тип по которому инстацировается List, который сидит в DataGridView</typeparam>
		/// <param name="grid"></param>
		/// <param name="subjectType"></param>
		private void RemoveAllRowsFromDataSourceList<ItemT>(DataGridView grid, string subjectType)
		{
			if (this.ReadOnly)
				return;

			try
			{
				List<ItemT> dataSource = grid.DataSource as List<ItemT>;
				if (dataSource == null)
					return;

				if (DialogResult.OK != MessageBox.Show(this,
					string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message, subjectType),
					string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Caption, subjectType),
					MessageBoxButtons.OKCancel,
					MessageBoxIcon.Question,
					MessageBoxDefaultButton.Button2))
					return;

				// Clears the same list object the set holds, so the set sees the change without
				// being reassigned.
				dataSource.Clear();

				grid.DataSource = null;
				grid.DataSource = dataSource;
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_RemoveAllItemsFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RemovingAllItems,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// The same enabling rules as for filters: edit and remove need a selected row, remove-all
		/// needs any row, and nothing is enabled while read-only.
		/// </summary>
		private void TuneOutputDeviceButtons()
		{
			this.editOutputDeviceButton.Enabled =
			this.removeOutputDeviceButton.Enabled =
				(!this.ReadOnly && (0 != this.outputDevicesGridView.SelectedRows.Count));
			this.removeAllOutputDevicesButton.Enabled = (!this.ReadOnly && (0 < this.outputDevicesGridView.Rows.Count));
		}
		private void CreateNewOutputDevice()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				// Output device dialogs get only the settings object. Unlike filters and account
				// mappings, they receive no presenter.
				OutputDeviceForm dialog = new OutputDeviceForm(new OutputDeviceSettings());
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					if (this.@set.OutputDevices == null)
						this.@set.OutputDevices = new List<OutputDeviceSettings>();
					this.@set.OutputDevices.Add(dialog.Device);

					this.outputDevicesGridView.DataSource = null;
					this.outputDevicesGridView.DataSource = this.@set.OutputDevices;
					this.outputDevicesGridView.ClearSelection();
					this.outputDevicesGridView.Rows[this.@set.OutputDevices.Count - 1].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NewOutputDeviceAddingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_OutputDeviceChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		private void EditOutputDevice()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				if (0 >= this.outputDevicesGridView.SelectedRows.Count)
				{
					// The wait cursor is dropped before the warning so the message box is not
					// shown under it. The `finally` block still restores the saved cursor.
					this.Cursor = Cursors.Default;
					MessageBox.Show(
						AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NoDeviceSelected,
						AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_OutputDeviceChanging,
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
					return;
				}
				int selectedRowIndex = this.outputDevicesGridView.SelectedRows[0].Index;
				// The dialog is given the existing item, and `dialog.Device` then replaces that
				// item at the same index.
				OutputDeviceForm dialog = new OutputDeviceForm(this.@set.OutputDevices[selectedRowIndex]);
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					this.@set.OutputDevices.RemoveAt(selectedRowIndex);
					this.@set.OutputDevices.Insert(selectedRowIndex, dialog.Device);

					this.outputDevicesGridView.ClearSelection();
					this.outputDevicesGridView.Rows[selectedRowIndex].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_OutputDeviceEditingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_OutputDeviceChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}

		/// <summary>
		/// The same enabling rules as for output devices, applied to the driver grid and its
		/// buttons.
		/// </summary>
		private void TuneOutputDriverButtons()
		{
			this.editOutputDriverButton.Enabled =
			this.removeOutputDriverButton.Enabled =
				(!this.ReadOnly && (0 != this.outputDriversGridView.SelectedRows.Count));
			this.removeAllOutputDriversButton.Enabled = (!this.ReadOnly && (0 < this.outputDriversGridView.Rows.Count));
		}
		private void CreateNewOutputDriver()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				// Same add flow as for output devices: the list is created if needed, the grid is
				// rebound, and the last row is selected.
				OutputDriverForm dialog = new OutputDriverForm(new OutputDriverSettings());
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					if (this.@set.OutputDrivers == null)
						this.@set.OutputDrivers = new List<OutputDriverSettings>();
					this.@set.OutputDrivers.Add(dialog.Driver);

					this.outputDriversGridView.DataSource = null;
					this.outputDriversGridView.DataSource = this.@set.OutputDrivers;
					this.outputDriversGridView.ClearSelection();
					this.outputDriversGridView.Rows[this.@set.OutputDrivers.Count - 1].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NewOutputDriverAddingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_OutputDriverChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		private void EditOutputDriver()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				if (0 >= this.outputDriversGridView.SelectedRows.Count)
				{
					this.Cursor = Cursors.Default;
					MessageBox.Show(
						AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NoDriverSelected,
						AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_OutputDriverChanging,
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
					return;
				}
				int selectedRowIndex = this.outputDriversGridView.SelectedRows[0].Index;
				// The edit replaces the driver at the selected index with the dialog's result, so
				// the list order is kept.
				OutputDriverForm dialog = new OutputDriverForm(this.@set.OutputDrivers[selectedRowIndex]);
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					this.@set.OutputDrivers.RemoveAt(selectedRowIndex);
					this.@set.OutputDrivers.Insert(selectedRowIndex, dialog.Driver);

					this.outputDriversGridView.ClearSelection();
					this.outputDriversGridView.Rows[selectedRowIndex].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_OutputDriverEditingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_OutputDriverChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}

		/// <summary>
		/// The same enabling rules as for the other grids, applied to the RWO column grid and its
		/// edit, remove and remove-all buttons.
		/// </summary>
		private void TuneRwoColumnButtons()
		{
			this.editRwoColumnButton.Enabled =
			this.removeRwoColumnButton.Enabled =
				(!this.ReadOnly && (0 != this.rwoColumnsGridView.SelectedRows.Count));
			this.removeAllRwoColumnsButton.Enabled = (!this.ReadOnly && (0 < this.rwoColumnsGridView.Rows.Count));
		}
		private void CreateNewRwoColumn()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				// Column dialogs start from a new `RwoColumn`. The result is appended, so its
				// position sets its place in the column list.
				RWOColumnForm dialog = new RWOColumnForm(new RwoColumn());
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					if (this.@set.RwoColumns == null)
						this.@set.RwoColumns = new List<RwoColumn>();
					this.@set.RwoColumns.Add(dialog.Column);

					this.rwoColumnsGridView.DataSource = null;
					this.rwoColumnsGridView.DataSource = this.@set.RwoColumns;
					this.rwoColumnsGridView.ClearSelection();
					this.rwoColumnsGridView.Rows[this.@set.RwoColumns.Count - 1].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NewRwoColumnAddingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RwoColumnChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		private void EditRwoColumn()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				if (0 >= this.rwoColumnsGridView.SelectedRows.Count)
				{
					this.Cursor = Cursors.Default;
					MessageBox.Show(
						AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NoRwoColumnSelected,
						AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RwoColumnChanging,
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
					return;
				}
				int selectedRowIndex = this.rwoColumnsGridView.SelectedRows[0].Index;
				// The edited column goes back at its old index, so the column order is unchanged.
				RWOColumnForm dialog = new RWOColumnForm(this.@set.RwoColumns[selectedRowIndex]);
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					this.@set.RwoColumns.RemoveAt(selectedRowIndex);
					this.@set.RwoColumns.Insert(selectedRowIndex, dialog.Column);

					this.rwoColumnsGridView.ClearSelection();
					this.rwoColumnsGridView.Rows[selectedRowIndex].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_RwoColumnEditingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RwoColumnChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}

		/// <summary>
		/// The same enabling rules as for the other grids, applied to the account mapping grid and
		/// its buttons.
		/// </summary>
		private void TuneAccountMappingButtons()
		{
			this.editAccountMappingButton.Enabled =
			this.removeAccountMappingButton.Enabled =
					(!this.ReadOnly && (0 != this.accountMappingsGridView.SelectedRows.Count));
			this.removeAllAccountMappingsButton.Enabled = (!this.ReadOnly && (0 < this.accountMappingsGridView.Rows.Count));
		}
		private void CreateNewAccountMapping()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				// Account mapping dialogs receive the presenter as well as a new mapping. The grid
				// is rebound and its last row selected.
				AccountMappingForm dialog = new AccountMappingForm(this.presenter, new AccountMappingSettings());
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					if (this.@set.AccountMappings == null)
						this.@set.AccountMappings = new List<AccountMappingSettings>();
					this.@set.AccountMappings.Add(dialog.Mapping);

					this.accountMappingsGridView.DataSource = null;
					this.accountMappingsGridView.DataSource = this.@set.AccountMappings;
					this.accountMappingsGridView.ClearSelection();
					this.accountMappingsGridView.Rows[this.@set.AccountMappings.Count - 1].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NewAccountMappingAddingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_AccountMappingChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		private void EditAccountMapping()
		{
			if (this.ReadOnly)
				return;

			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				if (0 >= this.accountMappingsGridView.SelectedRows.Count)
				{
					this.Cursor = Cursors.Default;
					MessageBox.Show(
						AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_NoAccountMappingSelected,
						AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_AccountMappingChanging,
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
					return;
				}
				int selectedRowIndex = this.accountMappingsGridView.SelectedRows[0].Index;
				// The edited mapping replaces the original at the same index, and that row is
				// selected again.
				AccountMappingForm dialog = new AccountMappingForm(this.presenter, this.@set.AccountMappings[selectedRowIndex]);
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					this.@set.AccountMappings.RemoveAt(selectedRowIndex);
					this.@set.AccountMappings.Insert(selectedRowIndex, dialog.Mapping);

					this.accountMappingsGridView.ClearSelection();
					this.accountMappingsGridView.Rows[selectedRowIndex].Selected = true;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_AccountMappingEditingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_AccountMappingChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}

		/// <summary>
		/// Builds a new system settings object from the two combo boxes' selected values. A missing
		/// or empty value is stored as null.
		/// </summary>
		private void UpdateSystem()
		{
			this.@set.System = new AmSystemSettings(
			  String.IsNullOrEmpty(this.applicationNameComboBox.SelectedValue as string) ? null : this.applicationNameComboBox.SelectedValue as string,
			  String.IsNullOrEmpty(this.applicationVersionComboBox.SelectedValue as string) ? null : this.applicationVersionComboBox.SelectedValue as string);
		}

		private void UpdateDBSettings()
		{
			// Empty connection string or password text is stored as null.
			this.@set.DB =
				new FenveTor.AssetManagement.Settings.ApplicationLink.DBSettings(
				String.IsNullOrEmpty(this.dbConnectionStringTextBox.Text) ? null : this.dbConnectionStringTextBox.Text,
				String.IsNullOrEmpty(this.dbPasswordTextBox.Text) ? null : this.dbPasswordTextBox.Text);
		}


		private void UpdateImport()
		{
			// The new instance is overwritten by `Update`. When no document type is selected, the
			// stored id is therefore null, not this empty instance.
			MeridianDocumentTypeId documentTypeId = new MeridianDocumentTypeId();

			this.Update<MeridianDocumentTypeId>(ref documentTypeId, this.importDocumentTypeComboBox);

			this.@set.Import = new ImportSettings(
				String.IsNullOrEmpty(this.importUploadHandlerTextBox.Text) ? null : this.importUploadHandlerTextBox.Text,
				String.IsNullOrEmpty(this.importPathTextBox.Text) ? null : this.importPathTextBox.Text,
				documentTypeId);
		}

		/// <summary>
		/// Обновляет перечень экранных представлений.
		/// </summary>
		private void UpdateDisplayReferences()
		{
			List<MeridianReferenceTypeDisplayId> displayTypes = new List<MeridianReferenceTypeDisplayId>();

			foreach (ListViewItem item in referencesListView.CheckedItems)
			{
				// The first sub-item is the item's own text, shown in the column whose header
				// `Tag` is "id". Items with empty text are skipped, and the string is converted
				// with the id type's explicit conversion.
				string id = item.SubItems[0].Text;
				if (!String.IsNullOrEmpty(id))
					displayTypes.Add((MeridianReferenceTypeDisplayId)id);
			}
			// An empty selection is stored as null, not as an empty list. Checking no items gives
			// `ReferenceTypes == null`.
			@set.ReferenceTypes = ((0 < displayTypes.Count) ? displayTypes : null);
		}

		private void UpdateConnectionSettings()
		{
			// When document properties are used, both separator fields are stored as null whatever
			// the controls show. Otherwise the flag follows its check box, and the separator text
			// is kept unless the box is unchecked and the text is empty. Unchecked with "." keeps
			// ".", unchecked with no text gives null, and checked keeps the text as it stands.
			@set.Connection = new ConnectionSettings(
			  useDocumentsProperties: useDocumentsPropertiesCheckBox.Checked,
			  rootUrl: String.IsNullOrEmpty(connectionRootUrlTextBox.Text) ? null : connectionRootUrlTextBox.Text,
			  useObjectSiteSeparator: useDocumentsPropertiesCheckBox.Checked ? (bool?)null : connectionUseObjectSiteSeparatorCheckBox.Checked,
			  objectSiteSeparator: (useDocumentsPropertiesCheckBox.Checked || (!this.connectionUseObjectSiteSeparatorCheckBox.Checked && String.IsNullOrEmpty(connectionObjectSiteSeparatorTextBox.Text))) ? null : connectionObjectSiteSeparatorTextBox.Text);
		}
		/// <summary>
		/// В зависимости от доступности вариантов не делает видимым ненужный на данный момент комбобокс.
		/// </summary>
		private void SetApplicationVersionComboBoxVisibility()
		{
			// Relies on the presenter having bound a `BindingSource`. The version selector is
			// hidden while that source holds no items.
			this.applicationVersionComboBox.Visible = ((this.applicationVersionComboBox.DataSource as System.Windows.Forms.BindingSource).Count > 0);
		}
		/// <summary>
		/// В зависимости от выбранного состояния чекбокса устореждает видимость и доступность полей кокнфигурирования соединения.
		/// </summary>
		private void SetConnectionVisibilityAndEnabling()
		{
			// The separator controls are shown only when document properties are not used. The
			// separator text box is editable only outside read-only mode and while its check box
			// is checked. While the panel is hidden, its enabled state is left as it was.
			connectionDetailsPanel.Visible = !useDocumentsPropertiesCheckBox.Checked;
			if (connectionDetailsPanel.Visible)
			{
				connectionObjectSiteSeparatorTextBox.Enabled = (!this.ReadOnly && connectionUseObjectSiteSeparatorCheckBox.Checked);
			}
		}
		/// <summary>
		/// Открывает диалоговое окно для редактирования корневого URL.
		/// </summary>
		private void EditRootUrl()
		{
			// Only the text box is changed. The URL reaches the set when
			// `UpdateConnectionSettings` runs in `UpdateSet`.
			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;

				UrlForm dialog = new UrlForm(this.connectionRootUrlTextBox.Text);
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					this.connectionRootUrlTextBox.Text = dialog.Url;
				}
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_RootUrlEditingFailed, ex),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgBoxTitle_RootUrlChanging,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		/// <summary>
		/// Выполняет проверку правильности указанной в конфигурации строки подключения к БД.
		/// В случае успеха выдаёт сообщение об успехе, в противном случае - с причинами ошибки.
		/// </summary>
		private void TestConnection()
		{
			System.Windows.Forms.Cursor cursor = this.Cursor;
			try
			{
				this.Cursor = Cursors.WaitCursor;
				this.Enabled = false;
				// Tests the text now in the boxes, not the saved set, by opening an ADODB
				// connection and closing it at once. The password is appended as a `Pwd` item:
				// "Provider=X;User Id=u" with password "p" becomes "Provider=X;User Id=u;Pwd=p".
				// Any failure is reported with the exception's message only.
				ConnectionClass conn = new ConnectionClass();
				string connectionString = string.Format("{0};Pwd={1}",
				this.dbConnectionStringTextBox.Text, this.dbPasswordTextBox.Text);
				conn.Open(connectionString, null, null, 0);
				conn.Close();

				MessageBox.Show(
					  AssetManagement_UI_Settings.ApplicationLinkForm_InfoMsg_DbConnectionExists,
					  AssetManagement_UI_Settings.ApplicationLinkForm_MsgTitle_TestDbConnection,
					  MessageBoxButtons.OK,
					  MessageBoxIcon.Information);
			}
			catch (System.Exception ex)
			{
				MessageBox.Show(
					string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_TestDbConnectionFailed, ex.Message),
					AssetManagement_UI_Settings.ApplicationLinkForm_MsgTitle_TestDbConnection,
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				this.Enabled = true;
				this.Cursor = cursor;
			}
		}
		#endregion вспомогательные функции для работы с UI



		private void configurationNameComboBox_SelectedValueChanged(object sender, EventArgs e)
		{
			if (configurationNameComboBox.SelectedIndex != -1)
			{
				if (presenter.SelectSet(configurationNameComboBox.SelectedItem as string))
				{
					// The form keeps the presenter's own set object, so edits made through the
					// grids change the presenter's current set directly.
					@set = presenter.Set;
					TuneForSet();
				}

				else
					configurationNameComboBox.SelectedIndex = -1;
			}
			else
			{
				@set = null;
				TuneForSet();
			}
		}

		private void newConfigurationButton_Click(object sender, EventArgs e)
		{
			this.CreateNewConfiguration();
		}

		private void renameConfigurationButton_Click(object sender, EventArgs e)
		{
			this.RenameConfiguration();
		}

		private void removeConfigurationButton_Click(object sender, EventArgs e)
		{
			this.RemoveConfiguration();
		}

		/// <summary>
		/// Subscribed in `TuneForSet` and removed in `ClearControls`. It re-checks whether the
		/// version selector should be visible whenever its bound list changes.
		/// </summary>
		private void applicationVersionComboBoxBindingSource_ListChanged(object sender, System.ComponentModel.ListChangedEventArgs e)
		{
			this.SetApplicationVersionComboBoxVisibility();
		}

		/// <summary>
		/// Both check boxes share one routine, because the panel's visibility and the separator
		/// box's enabled state depend on the two together.
		/// </summary>
		private void useDocumentsPropertiesCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			this.SetConnectionVisibilityAndEnabling();
		}

		private void connectionUseObjectSiteSeparatorCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			this.SetConnectionVisibilityAndEnabling();
		}

		/// <summary>
		/// Each grid's selection change re-applies its buttons' enabled states. Buttons tagged "1"
		/// are updated only through these calls.
		/// </summary>
		private void filtersGridView_SelectionChanged(object sender, EventArgs e)
		{
			this.TuneFilterButtons();
		}

		private void newFilterButton_Click(object sender, EventArgs e)
		{
			CreateNewFilter();
		}

		private void editFilterButton_Click(object sender, EventArgs e)
		{
			EditFilter();
		}

		/// <summary>
		/// A double-click on a cell does the same as the edit button, including the read-only check
		/// and the warning when no row is selected.
		/// </summary>
		private void filtersGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			EditFilter();
		}

		private void removeFilterButton_Click(object sender, EventArgs e)
		{
			// The localized plural name of the objects is what the confirmation message and
			// caption show.
			this.RemoveSelectedRowsFromDataSourceList<FilterSettings>(this.filtersGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_Filters);
		}

		private void removeAllFiltersButton_Click(object sender, EventArgs e)
		{
			this.RemoveAllRowsFromDataSourceList<FilterSettings>(this.filtersGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_Filters);
		}

		private void outputDevicesGridView_SelectionChanged(object sender, EventArgs e)
		{
			this.TuneOutputDeviceButtons();
		}

		private void newOutputDeviceButton_Click(object sender, EventArgs e)
		{
			CreateNewOutputDevice();
		}

		private void editOutputDeviceButton_Click(object sender, EventArgs e)
		{
			EditOutputDevice();
		}

		private void outputDevicesGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			EditOutputDevice();
		}

		private void removeOutputDeviceButton_Click(object sender, EventArgs e)
		{
			// Removes the selected output devices through the shared routine, which asks for
			// confirmation first.
			this.RemoveSelectedRowsFromDataSourceList<OutputDeviceSettings>(this.outputDevicesGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_OutputDevices);
		}

		private void removeAllOutputDevicesButton_Click(object sender, EventArgs e)
		{
			this.RemoveAllRowsFromDataSourceList<OutputDeviceSettings>(this.outputDevicesGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_OutputDevices);
		}

		private void outputDriversGridView_SelectionChanged(object sender, EventArgs e)
		{
			this.TuneOutputDriverButtons();
		}

		private void newOutputDriverButton_Click(object sender, EventArgs e)
		{
			CreateNewOutputDriver();
		}

		private void editOutputDriverButton_Click(object sender, EventArgs e)
		{
			EditOutputDriver();
		}

		private void outputDriversGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			EditOutputDriver();
		}

		private void removeOutputDriverButton_Click(object sender, EventArgs e)
		{
			// Removes the selected output drivers through the shared routine, with the driver
			// wording in the confirmation.
			this.RemoveSelectedRowsFromDataSourceList<OutputDriverSettings>(this.outputDriversGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_OutputDrivers);
		}

		private void removeAllOutputDriversButton_Click(object sender, EventArgs e)
		{
			this.RemoveAllRowsFromDataSourceList<OutputDriverSettings>(this.outputDriversGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_OutputDrivers);
		}

		private void rwoColumnsGridView_SelectionChanged(object sender, EventArgs e)
		{
			this.TuneRwoColumnButtons();
		}

		private void newRwoColumnButton_Click(object sender, EventArgs e)
		{
			CreateNewRwoColumn();
		}

		private void editRwoColumnButton_Click(object sender, EventArgs e)
		{
			EditRwoColumn();
		}

		private void rwoColumnsGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			EditRwoColumn();
		}

		private void removeRwoColumnButton_Click(object sender, EventArgs e)
		{
			// Removes the selected RWO columns. The columns that remain keep their relative order.
			this.RemoveSelectedRowsFromDataSourceList<RwoColumn>(this.rwoColumnsGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_RWOColumns);
		}

		private void removeAllRwoColumnsButton_Click(object sender, EventArgs e)
		{
			this.RemoveAllRowsFromDataSourceList<RwoColumn>(this.rwoColumnsGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_RWOColumns);
		}

		private void accountMappingsGridView_SelectionChanged(object sender, EventArgs e)
		{
			this.TuneAccountMappingButtons();
		}

		private void newAccountMappingButton_Click(object sender, EventArgs e)
		{
			CreateNewAccountMapping();
		}

		private void editAccountMappingButton_Click(object sender, EventArgs e)
		{
			EditAccountMapping();
		}

		private void accountMappingsGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			EditAccountMapping();
		}

		private void removeAccountMappingButton_Click(object sender, EventArgs e)
		{
			// Removes the selected account mappings through the shared routine, with the mapping
			// wording in the confirmation.
			this.RemoveSelectedRowsFromDataSourceList<AccountMappingSettings>(this.accountMappingsGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_accountMappings);
		}

		private void removeAllAccountMappingsButton_Click(object sender, EventArgs e)
		{
			this.RemoveAllRowsFromDataSourceList<AccountMappingSettings>(this.accountMappingsGridView, AssetManagement_UI_Settings.ApplicationLinkForm_DeleteObjectDialog_Message_Objects_accountMappings);
		}

		private void editOpenUrlButton_Click(object sender, EventArgs e)
		{
			this.EditRootUrl();
		}

		/// <summary>
		/// Double-clicking the URL box opens the same editor as the button next to it.
		/// </summary>
		private void connectionRootUrlTextBox_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			this.EditRootUrl();
		}

		/// <summary>
		/// Tests whatever the connection string and password boxes hold at this moment, whether or
		/// not they were saved.
		/// </summary>
		private void testConnectionButton_Click(object sender, EventArgs e)
		{
			this.TestConnection();
		}

		
	} // ApplicationLinkForm
} // FenveTor.AssetManagement.UI.Settings.ApplicationLink
