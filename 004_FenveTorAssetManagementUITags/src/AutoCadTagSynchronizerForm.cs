/*
 * Shows a modal dialog whose grid lists drawing tags next to the vault's tag objects, with every
 * decision left to the presenter. The constructor makes a new typed tag table, gives it to the
 * presenter and binds the grid to it, so the grid shows whatever the presenter writes into that
 * table. The first fill waits for the Shown event. Link, unlink and create first check the edit
 * privilege, then pick the selected rows the presenter accepts, call the presenter, show the
 * errors it returns and refill the table. Thrown exceptions are logged and shown in an error box
 * instead.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using log4net;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;

namespace FenveTor.AssetManagement.UI.Tags
{
    /// <summary>
    /// The tag synchronizer dialog of a drawing: its tags and the vault's tag objects in one grid, with
    /// link, unlink, create, edit and hotspot commands on the selected rows. The presenter's table is
    /// made here and refilled after every command.
    /// </summary>
    public class AutoCadTagSynchronizerForm : Form
    {
        /// <summary>
        /// Only ShowError writes to this log, so errors that Finish or the create handler show from
        /// a returned list are not logged.
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(AutoCadTagSynchronizerForm));

        private readonly IAutoCadTagSynchronizerPresenter presenter;

        public AutoCadTagSynchronizerForm(IAutoCadTagSynchronizerPresenter presenter)
        {
            // Checked before anything else, because the lines below dereference the presenter
            // straight away.
            if (presenter == null)
            {
                throw new ArgumentNullException("presenter");
            }
            this.presenter = presenter;
            InitializeComponent();
            // A new data set is made and only its Tag table is kept; the grid on the next line
            // binds to this same table instance.
            this.presenter.Data = new AutoCadTagSynchronizerDataSet().Tag;
            this.tagsDataGridView.DataSource = this.presenter.Data;
            // The CheckedChanged handler is already wired, so this can fire it; the handler then
            // finds the presenter value equal to the box and skips a refresh.
            this.compareTypesCheckBox.Checked = this.presenter.IncludeTagTypeInComparison;
            if (this.presenter.TextTags)
            {
                this.Text = AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_TextTags_Caption;
            }
            // The warning label shows only for users without edit privilege; the command buttons
            // stay enabled and refuse at click time.
            this.privilegeLabel.Visible = !this.presenter.UserHasEditPrivilege;
        }

        #region Rows

        /// <summary>
        /// Selected grid rows come in selection order, so they are sorted by Index to follow the
        /// grid order; each bound DataRowView is unwrapped to its TagRow. With no selection this
        /// returns an empty list, never null.
        /// </summary>
        private IList<AutoCadTagSynchronizerDataSet.TagRow> SelectedRows()
        {
            return this.tagsDataGridView.SelectedRows.Cast<DataGridViewRow>()
                .OrderBy(r => r.Index)
                .Select(r => (AutoCadTagSynchronizerDataSet.TagRow)((DataRowView)r.DataBoundItem).Row)
                .ToList();
        }

        /// <summary>
        /// The selected rows the command applies to, or null after telling the user why there are none.
        /// </summary>
        private IList<AutoCadTagSynchronizerDataSet.TagRow> RowsFor(Func<AutoCadTagSynchronizerDataSet.TagRow, bool> isApplicable, string noSelectionMessage)
        {
            var rows = SelectedRows();
            if (rows.Count == 0)
            {
                Tell(noSelectionMessage);
                return null;
            }
            // Selected rows the presenter rejects are dropped without a message; for example, 3
            // selected with 1 applicable returns just that 1 row.
            var applicable = rows.Where(isApplicable).ToList();
            if (applicable.Count == 0)
            {
                Tell(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ThereAreNoItemsApplicableForTheOperation);
                return null;
            }
            return applicable;
        }

        /// <summary>
        /// Returns false after telling the user, so callers only need to stop.
        /// </summary>
        private bool CheckEditPrivilege()
        {
            if (!this.presenter.UserHasEditPrivilege)
            {
                Tell(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_TitleMessage_UserHasNotPrivilegeToManageCurrentDocumentLinks);
            }
            return this.presenter.UserHasEditPrivilege;
        }

        #endregion

        #region Messages

        /// <summary>
        /// The caption is the form's Text, which is the text-tags caption when the constructor set
        /// it.
        /// </summary>
        private void Tell(string message)
        {
            MessageBox.Show(this, message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// The message is logged together with the exception, so its stack trace reaches the log
        /// even though the box shows only the text.
        /// </summary>
        private void ShowError(string message, Exception ex)
        {
            logger.Error(message, ex);
            MessageBox.Show(this, message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Shows the errors a command returned, each with the tag ids of the rows; the table is then
        /// refilled, as the presenter asks after every command.
        /// </summary>
        private void Finish(string format, IList<AutoCadTagSynchronizerDataSet.TagRow> rows, IEnumerable<AssetManagementException> errors)
        {
            // A null error list and null entries both count as no errors, so a clean result goes
            // straight to the refresh.
            var messages = (errors ?? Enumerable.Empty<AssetManagementException>()).Where(e => e != null).Select(e => e.Message).ToList();
            if (messages.Count > 0)
            {
                // The ids of every row passed in are listed, not only the failed ones; with rows A
                // and B and two errors the format gets "A, B" and the two messages on separate
                // lines.
                var tagIds = string.Join(", ", rows.Select(r => r.Id));
                MessageBox.Show(this, string.Format(format, tagIds, string.Join(Environment.NewLine, messages)), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // The refresh runs whether or not errors were shown, so rows the command did change
            // appear in the grid.
            RefreshRows();
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// The first fill happens here, once the form is on screen and can act as owner for
        /// anything the presenter shows.
        /// </summary>
        private void AutoCadTagSynchronizerForm_Shown(object sender, EventArgs e)
        {
            try
            {
                this.presenter.RefreshData(this);
                // Binding leaves the first row selected, so the selection is cleared and a command
                // acts only on rows the user picks.
                this.tagsDataGridView.ClearSelection();
            }
            catch (Exception ex)
            {
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ErrorDuringShown, ExceptionMessageBuilder.GetMessageWithInner(ex)), ex);
            }
        }

        /// <summary>
        /// Clearing the selection after each refill also deselects the rows a command just acted
        /// on.
        /// </summary>
        private void RefreshRows()
        {
            try
            {
                this.presenter.RefreshData(this);
                this.tagsDataGridView.ClearSelection();
            }
            catch (Exception ex)
            {
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_TagExtractionFailed, ExceptionMessageBuilder.GetMessageWithInner(ex)), ex);
            }
        }

        private void refreshButton_Click(object sender, EventArgs e)
        {
            RefreshRows();
        }

        private void compareTypesCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // The comparison keeps a programmatic Checked change that matches the presenter from
            // causing a second refresh.
            if (this.presenter.IncludeTagTypeInComparison != this.compareTypesCheckBox.Checked)
            {
                this.presenter.IncludeTagTypeInComparison = this.compareTypesCheckBox.Checked;
                RefreshRows();
            }
        }

        private void linkButton_Click(object sender, EventArgs e)
        {
            // The && in the conditional means RowsFor and its messages run only when the privilege
            // check passes; a null result means the user has already been told.
            var rows = CheckEditPrivilege() ? RowsFor(this.presenter.IsRowApplicableForLink, AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ThereAreNoSelectedReferences) : null;
            if (rows == null)
            {
                return;
            }
            try
            {
                // Errors the presenter returns go to Finish, but an exception thrown by Link lands
                // in the catch, which shows it without refreshing.
                Finish(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ReferencesCreationFailed, rows, this.presenter.Link(rows, this));
            }
            catch (Exception ex)
            {
                // Only the top exception's message is formatted here, not its inner exceptions.
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ReferencesCreationFailed, string.Join(", ", rows.Select(r => r.Id)), ex.Message), ex);
            }
        }

        private void unlinkButton_Click(object sender, EventArgs e)
        {
            // Same flow as link, with the presenter's unlink test and unlink call.
            var rows = CheckEditPrivilege() ? RowsFor(this.presenter.IsRowApplicableForUnlink, AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ThereAreNoSelectedReferences) : null;
            if (rows == null)
            {
                return;
            }
            try
            {
                Finish(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ReferencesRemovingFailed, rows, this.presenter.Unlink(rows, this));
            }
            catch (Exception ex)
            {
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ReferencesRemovingFailed, string.Join(", ", rows.Select(r => r.Id)), ex.Message), ex);
            }
        }

        private void createButton_Click(object sender, EventArgs e)
        {
            var rows = CheckEditPrivilege() ? RowsFor(this.presenter.IsRowApplicableForCreateNewObjects, AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ThereAreNoSelectedObjects) : null;
            if (rows == null)
            {
                return;
            }
            try
            {
                // Unlike Finish, the message gets only the error texts, with no tag ids.
                var errors = this.presenter.CreateNewObjects(rows, this).Where(ex => ex != null).Select(ex => ex.Message).ToList();
                if (errors.Count > 0)
                {
                    MessageBox.Show(this, string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_NewObjectsCreationFailed, string.Join(Environment.NewLine, errors)), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                // Refreshes whether or not errors were shown, as Finish does.
                RefreshRows();
            }
            catch (Exception ex)
            {
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_NewObjectsCreationFailed, ex.Message), ex);
            }
        }

        private void editButton_Click(object sender, EventArgs e)
        {
            // Exactly one row is required; zero and several selected rows each get their own
            // message.
            var rows = SelectedRows();
            if (rows.Count != 1)
            {
                Tell(rows.Count == 0
                    ? AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ThereAreNoSelectedItems
                    : AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_OperationIsAllowedOnlyForOneSelectedObject);
                return;
            }
            // Edit asks for no edit privilege here; whether the row can be edited is left to the
            // presenter.
            if (!this.presenter.IsRowApplicableForEditObject(rows[0]))
            {
                Tell(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ThereAreNoItemsApplicableForTheOperation);
                return;
            }
            try
            {
                // No refresh follows an edit.
                this.presenter.EditObject(rows[0], this);
            }
            catch (Exception ex)
            {
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_ObjectEditFailed, rows[0].ObjectName, rows[0].Id), ex);
            }
        }

        private void hotspotsButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Works on the whole drawing, not on the selection, and needs no privilege check
                // or refresh here.
                this.presenter.UpdateHotspots(this);
            }
            catch (Exception ex)
            {
                ShowError(string.Format(AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_ErrorMessage_HotspotsUpdateFailed, ExceptionMessageBuilder.GetMessageWithInner(ex)), ex);
            }
        }

        #endregion

        #region Windows Form Designer generated code

        private DataGridView tagsDataGridView;
        private GroupBox tagsGroupBox;
        private Label privilegeLabel;
        private CheckBox compareTypesCheckBox;
        private FlowLayoutPanel buttonsPanel;
        private Button refreshButton;
        private Button linkButton;
        private Button unlinkButton;
        private Button createButton;
        private Button editButton;
        private Button hotspotsButton;
        private Button closeButton;

        /// <summary>
        /// AutoGenerateColumns is off, so the grid shows only the six declared columns, whose
        /// DataPropertyName values must match the tag table's column names. The group box is added
        /// first so that, in the reverse z-order docking, it fills the space left by the label and
        /// button panel. Close and Escape both end the dialog through DialogResult.Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            this.tagsDataGridView = new DataGridView();
            this.tagsGroupBox = new GroupBox();
            this.privilegeLabel = new Label();
            this.compareTypesCheckBox = new CheckBox();
            this.buttonsPanel = new FlowLayoutPanel();
            this.refreshButton = NewButton("refreshButton", "&Refresh", this.refreshButton_Click);
            this.linkButton = NewButton("linkButton", "&Link", this.linkButton_Click);
            this.unlinkButton = NewButton("unlinkButton", "&Unlink", this.unlinkButton_Click);
            this.createButton = NewButton("createButton", "&Create Objects", this.createButton_Click);
            this.editButton = NewButton("editButton", "&Edit Object", this.editButton_Click);
            this.hotspotsButton = NewButton("hotspotsButton", "Update &Hotspots", this.hotspotsButton_Click);
            this.closeButton = NewButton("closeButton", "Close", null);
            //
            // tagsDataGridView
            //
            this.tagsDataGridView.AllowUserToAddRows = false;
            this.tagsDataGridView.AllowUserToDeleteRows = false;
            this.tagsDataGridView.AutoGenerateColumns = false;
            this.tagsDataGridView.Dock = DockStyle.Fill;
            this.tagsDataGridView.Name = "tagsDataGridView";
            this.tagsDataGridView.ReadOnly = true;
            this.tagsDataGridView.RowHeadersVisible = false;
            this.tagsDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.tagsDataGridView.Columns.AddRange(new DataGridViewColumn[]
            {
                NewColumn("Id", "Tag ID"), NewColumn("Type", "Type"), NewColumn("Status", "Status"), NewColumn("ObjectName", "Object"),
                new DataGridViewCheckBoxColumn { Name = "Referenced", DataPropertyName = "Referenced", HeaderText = "Linked" },
                new DataGridViewCheckBoxColumn { Name = "ExistsInFile", DataPropertyName = "ExistsInFile", HeaderText = "In Drawing" },
            });
            //
            // tagsGroupBox
            //
            this.tagsGroupBox.Controls.Add(this.tagsDataGridView);
            this.tagsGroupBox.Dock = DockStyle.Fill;
            this.tagsGroupBox.Name = "tagsGroupBox";
            this.tagsGroupBox.Text = AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_TextTags_GroupBox2Text;
            //
            // privilegeLabel
            //
            this.privilegeLabel.AutoSize = true;
            this.privilegeLabel.Dock = DockStyle.Top;
            this.privilegeLabel.Name = "privilegeLabel";
            this.privilegeLabel.Text = AssetManagement_UI_Tags.AutoCadTagSynchronizerForm_TextTags_Label1Text;
            //
            // compareTypesCheckBox
            //
            this.compareTypesCheckBox.AutoSize = true;
            this.compareTypesCheckBox.Name = "compareTypesCheckBox";
            this.compareTypesCheckBox.Text = "Compare &types";
            this.compareTypesCheckBox.CheckedChanged += new EventHandler(this.compareTypesCheckBox_CheckedChanged);
            //
            // buttonsPanel
            //
            this.buttonsPanel.AutoSize = true;
            this.buttonsPanel.Dock = DockStyle.Bottom;
            this.buttonsPanel.Name = "buttonsPanel";
            this.buttonsPanel.Controls.AddRange(new Control[]
            {
                this.refreshButton, this.linkButton, this.unlinkButton, this.createButton, this.editButton, this.hotspotsButton, this.compareTypesCheckBox, this.closeButton,
            });
            this.closeButton.DialogResult = DialogResult.Cancel;
            //
            // AutoCadTagSynchronizerForm
            //
            this.CancelButton = this.closeButton;
            this.ClientSize = new System.Drawing.Size(760, 480);
            this.Controls.Add(this.tagsGroupBox);
            this.Controls.Add(this.privilegeLabel);
            this.Controls.Add(this.buttonsPanel);
            this.Name = "AutoCadTagSynchronizerForm";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "AutoCAD Tag Synchronizer";
            this.Shown += new EventHandler(this.AutoCadTagSynchronizerForm_Shown);
        }

        /// <summary>
        /// A null click handler is allowed for the close button, which works through its
        /// DialogResult.
        /// </summary>
        private static Button NewButton(string name, string text, EventHandler click)
        {
            var button = new Button { Name = name, Text = text, AutoSize = true };
            if (click != null)
            {
                button.Click += click;
            }
            return button;
        }

        /// <summary>
        /// The column name doubles as the bound property name, so it has to equal a tag table
        /// column.
        /// </summary>
        private static DataGridViewColumn NewColumn(string name, string header)
        {
            return new DataGridViewTextBoxColumn { Name = name, DataPropertyName = name, HeaderText = header };
        }

        #endregion
    }
}
