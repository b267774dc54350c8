/*
 * Lists the .eml files of a folder in a tree grid, with one parent row per message and one child
 * row per attachment, and lets the user tick rows and pick a doc type for each before handing the
 * list to MailProcessor for batch import. Load adds the columns, loads the doc type lists and
 * calls ReadMessages, which starts bgwReader. DoWork parses each file into emailList, and
 * RunWorkerCompleted filters attachments and rebuilds the tree from that list. Export copies the
 * grid back into emailList by position, so top-level row i must stay aligned with emailList[i] and
 * child row k with Items[k + 1]. Closing while a read is running is deferred until the worker
 * completes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

using LotusManager;

using AdvancedDataGridView;

using log4net;

namespace LotusManagerUI
{
    public partial class LotusManagerMainForm : Form
    {
        /// <summary>
        /// Cell indexes that must match the order CreateColumns adds columns: checkbox at 0,
        /// subject tree column at 1, doc type combo at 2.
        /// </summary>
        const int col_CHECKBOX = 0;
        const int col_DOCTYPE = 2;

        /// <summary>
        /// A WM_USER message whose WParam and LParam both equal OCX_IDENTIFIER makes WndProc rescan
        /// the folder.
        /// </summary>
        const int WM_USER = 0x0400;
        const int OCX_IDENTIFIER = 0x12345678;

        /// <summary>
        /// Set when the form is closed during a read, so RunWorkerCompleted disposes and closes
        /// instead of building the tree.
        /// </summary>
        bool forceClose;
        /// <summary>
        /// Starts true even though RunWorkerCompleted expands parents that have attachments, so the
        /// first toggle expands every node.
        /// </summary>
        bool collapsed = true;
        /// <summary>
        /// True while btnExport_Click runs; ReadMessages will not start a rescan while it is set.
        /// </summary>
        bool isBusy;

        /// <summary>
        /// Total grows in DoWork and Seleted grows in GetChanges; export resets the other four
        /// fields but leaves Total as it is.
        /// </summary>
        ItemCounter msgCounter = new ItemCounter();
        ItemCounter docCounter = new ItemCounter();

        /// <summary>
        /// Only its EmbeddedAttachments value is used, as the filtering flag after each read.
        /// </summary>
        UserSettings profile = new UserSettings();

        String emlFolder;
        /// <summary>
        /// Snapshot taken by ReadMessages on the UI thread before the worker starts, then read by
        /// DoWork.
        /// </summary>
        String[] emlFiles;

        /// <summary>
        /// Rebuilt on each read; Items[0] is the message itself and Items[1..] are its attachments.
        /// </summary>
        List<EmailMessage> emailList;
        MailProcessor emailProcessor;

        /// <summary>
        /// Bound as DataSource to every attachment and message combo cell; an empty message list
        /// keeps export disabled.
        /// </summary>
        List<string> itemsAttachDocTypes;
        List<string> itemsMessageDocTypes;
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        public LotusManagerMainForm(MailProcessor emailProcessor, String emlFolder)
        {
            InitializeComponent();

            this.emlFolder = emlFolder;
            this.emailProcessor = emailProcessor;
        }

        private void LotusManagerMainForm_Load(object sender, EventArgs e)
        {
            // Columns must exist and the doc type lists must be loaded before RunWorkerCompleted
            // fills cells by index and binds the combos.
            CreateColumns();
            InitializeDocTypes();

            ReadMessages();

            // ReadMessages only starts the worker, so this runs before any rows exist.
            Font = SystemFonts.MenuFont;
        }

        private void LotusManagerMainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Cancels this close and asks both the processor and the worker to stop;
            // RunWorkerCompleted then finishes the shutdown because forceClose is set.
            if (bgwReader.IsBusy)
            {
                emailProcessor.StopExecution = true;
                bgwReader.CancelAsync();
                forceClose = true;
                e.Cancel = true;
            }
            else
            {
                // Worker idle: release the grid and processor directly.
                treeGridView.Dispose();
                emailProcessor.Dispose();
                log.Info(Properties.Resources.Main_AppClose);
            }
        }

        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_USER)
            {
                // Both parameters must carry the identifier; any other WM_USER message is ignored
                // here.
                if (OCX_IDENTIFIER == (int)m.WParam && OCX_IDENTIFIER == (int)m.LParam)
                {
                    ReadMessages();
                }
            }

            // Every message, including the matched one, still reaches the base handler.
            base.WndProc(ref m);
        }

        private void treeGridView_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {

            // With a single selected row the combo edit only changes its own cell, so no extra
            // handler is needed.
            if (((DataGridView)treeGridView).SelectedRows.Count < 2)
            {
                return;
            }

            ComboBox combo = e.Control as ComboBox;
            if (combo != null)
            {
                // Remove an existing event-handler, if present, to avoid 
                // adding multiple handlers when the editing control is reused.
                combo.SelectionChangeCommitted -= new EventHandler(combo_SelectionChangeCommitted);

                // Add the event handler. 
                combo.SelectionChangeCommitted += new EventHandler(combo_SelectionChangeCommitted);
            }
        }

        private void combo_SelectionChangeCommitted(object sender, EventArgs e)
        {
            ComboBox cmb = sender as ComboBox;

            if (cmb == null)
            {
                return;
            }

            // The chosen doc type is applied to the other selected rows in
            // combo_SelectionChangeCommitted below.
            string dt = cmb.SelectedValue.ToString();

            DataGridViewSelectedRowCollection selectedRows = ((DataGridView)treeGridView).SelectedRows;
            if (selectedRows.Count > 1)
            {
                // Messages and attachments use different doc type lists, so only rows at the same
                // tree level as the first row in SelectedRows are changed.
                int level = treeGridView.GetNodeForRow(selectedRows[0].Index).Level;

                foreach (DataGridViewRow r in selectedRows)
                {
                    TreeGridNode node = treeGridView.GetNodeForRow(r);

                    if (node.Level == level)
                    {
                        // Choosing a doc type also ticks the row for export.
                        node.Cells[col_DOCTYPE].Value = dt;
                        node.Cells[col_CHECKBOX].Value = true;
                    }
                }
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // If a read is running, the button cancels it; otherwise it closes the form. The
            // button caption is switched between these roles by ReadMessages and
            // RunWorkerCompleted.
            treeGridView.ReadOnly = false;

            if (bgwReader.IsBusy)
            {
                bgwReader.CancelAsync();
            }
            else
            {
                Close();
            }
        }

        private void btnExport_Click(object sender, EventArgs e)
        {
            // BatchImport runs synchronously on the UI thread; isBusy makes any rescan request
            // that arrives meanwhile do nothing.
            isBusy = true;

            log.Info(Properties.Resources.Main_ExportingMsg);

            // Seleted counts are rebuilt by GetChanges for this export.
            msgCounter.Seleted = msgCounter.Succeeded = msgCounter.Failed = msgCounter.Skipped = 0;
            docCounter.Seleted = docCounter.Succeeded = docCounter.Failed = docCounter.Skipped = 0;

            contextMenu.Enabled = false;
            treeGridView.ReadOnly = true;
            btnExport.Enabled = false;

            emailProcessor.parentWindow = this;

            // Must run before BatchImport so that IsValid and DocTypeName on each item reflect the
            // grid.
            GetChanges();

            emailProcessor.BatchImport(emailList);

            contextMenu.Enabled = true;
            treeGridView.ReadOnly = false;
            btnExport.Enabled = true;

            isBusy = false;
        }

        private void UpdateCaptionAndExportButton()
        {
            // An empty vault context disables export and shows a placeholder in the caption.
            var v = emailProcessor.GetVaultContextString();
            if (String.IsNullOrEmpty(v))
            {
                btnExport.Enabled = false;
                v = Properties.Resources.Main_NoVaultSelected;
            }
            else
            {
                // With a vault selected, export still needs at least one message doc type.
                if (itemsMessageDocTypes.Count == 0)
                {
                    btnExport.Enabled = false;
                }
                else
                {
                    btnExport.Enabled = true;
                }
            }
            this.Text = String.Format(Properties.Resources.Main_FormCaption, v);
        }

        private void btnVault_Click(object sender, EventArgs e)
        {
            var userSettings = new UserSettings();
            // BrowseContext fills userSettings by ref; nothing happens unless it returns true.
            if (AmmFacade.BrowseContext(ref userSettings, (int)Handle))
            {
                try
                {
                    // A failed connection is only logged; the doc types and messages are still
                    // reloaded below.
                    emailProcessor.ConnectToVault(userSettings.ServerName, userSettings.DataStoreName, userSettings.VaultName, userSettings.VaultDisplayName, userSettings.WorkAreaName, userSettings.VaultFolder);
                }
                catch (Exception exc)
                {
                    log.Warn(exc);
                }

                try
                {
                    // Reloads the lists before the read so the combos built on completion bind to
                    // the current settings.
                    InitializeDocTypes();
                    ReadMessages();

                    if (emailProcessor.SkipDocTypesDialog)
                    {
                        // ReadMessages has just started the worker, so this call cancels the read
                        // when the worker is busy; otherwise it closes the form. The form is then
                        // hidden and the whole folder is imported without the grid.
                        btnCancel_Click(sender, e);
                        this.Visible = false;
                        emailProcessor.UnattendedBatchImport(emlFolder, userSettings.EmbeddedAttachments);
                    }
                }
                catch (Exception exc)
                {
                    log.Warn(exc);
                }
            }
        }

        private void GetChanges()
        {
            // Mapping example: top-level row 2 with child row 0 writes emailList[2].Items[1].
            for (int parent = 0; parent < treeGridView.Nodes.Count; parent++)
            {
                // The cast requires a bool in the cell, which RunWorkerCompleted sets from
                // IsValid.
                if ((Boolean)treeGridView.Nodes[parent].Cells[col_CHECKBOX].Value)
                {
                    emailList[parent].Items[0].IsValid = true;
                    object msgDocType = treeGridView.Nodes[parent].Cells[col_DOCTYPE].Value;
                    emailList[parent].Items[0].DocTypeName = (msgDocType != null) ? msgDocType.ToString() : null;
                    
                    // A ticked message counts once as a selected message and once as a selected
                    // document.
                    msgCounter.Seleted++;
                    docCounter.Seleted++;
                }
                else // email message not exported
                {
                    emailList[parent].Items[0].IsValid = false;
                    emailList[parent].Items[0].DocTypeName = null;
                }

                // Children are processed whatever the parent's tick, so an attachment can be
                // exported while its message is not.
                for (int child = 0; child < treeGridView.Nodes[parent].Nodes.Count; child++)
                {
                    if ((Boolean)treeGridView.Nodes[parent].Nodes[child].Cells[col_CHECKBOX].Value)
                    {
                        emailList[parent].Items[child + 1].IsValid = true;
                        object itemDocType = treeGridView.Nodes[parent].Nodes[child].Cells[col_DOCTYPE].Value;
                        emailList[parent].Items[child + 1].DocTypeName = (itemDocType != null) ? itemDocType.ToString() : null;

                        docCounter.Seleted++;
                    }
                    else // email item not exported
                    {
                        emailList[parent].Items[child + 1].IsValid = false;
                        emailList[parent].Items[child + 1].DocTypeName = null;
                    }
                }
            }
        }

        private void CreateColumns()
        {
            // Added first so it lands at col_CHECKBOX; the TreeGridColumn second and the combo
            // third at col_DOCTYPE.
            DataGridViewCheckBoxColumn chkBoxColumn = new DataGridViewCheckBoxColumn(false);
            chkBoxColumn.Name = Properties.Resources.Main_ColumnNameExport;
            chkBoxColumn.HeaderText = Properties.Resources.Main_ColumnNameExport;
            chkBoxColumn.TrueValue = true;
            chkBoxColumn.FalseValue = false;
            chkBoxColumn.Resizable = DataGridViewTriState.False;
            chkBoxColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader;

            treeGridView.Columns.Add(chkBoxColumn);

            TreeGridColumn subjectColumn = new TreeGridColumn();
            subjectColumn.Name = Properties.Resources.Main_ColumnNameSubject;
            subjectColumn.HeaderText = Properties.Resources.Main_ColumnNameSubject2;
            subjectColumn.ReadOnly = true;
            subjectColumn.MinimumWidth = 200;
            subjectColumn.FillWeight = 500;

            treeGridView.Columns.Add(subjectColumn);

            DataGridViewComboBoxColumn docTypeColumn = new DataGridViewComboBoxColumn();
            docTypeColumn.HeaderText = Properties.Resources.Main_ColumnNameDocType1;
            docTypeColumn.Name = Properties.Resources.Main_ColumnNameDocType2;
            docTypeColumn.ReadOnly = false;
            docTypeColumn.MinimumWidth = 200;
            docTypeColumn.FillWeight = 200;

            treeGridView.Columns.Add(docTypeColumn);
        }

        private void InitializeDocTypes()
        {
            // The lists from the processor's settings are assigned directly; nothing is copied.
            itemsMessageDocTypes = emailProcessor.Manager.ApplicationSettings.MessageDocTypes;
            itemsAttachDocTypes = emailProcessor.Manager.ApplicationSettings.AttachDocTypes;
        }

        private void ReadMessages()
        {
            // Skips the request if a read or an export is already running.
            if (!bgwReader.IsBusy && !isBusy)
            {
                log.Info(Properties.Resources.Main_AnalyzingMsgs);

                contextMenu.Enabled = false;
                btnExport.Enabled = false;
                btnCancel.Text = Properties.Resources.Main_BtnCaption1;

                emailList = new List<EmailMessage>();
                // Only files directly in emlFolder whose names end in .eml, in any case, are read.
                emlFiles = Array.FindAll(Directory.GetFiles(emlFolder), f => f.EndsWith(".eml", StringComparison.OrdinalIgnoreCase));

                progressBar.Visible = true;
                // Each file adds 1, so the bar stops short of full; e.g. 10 files give Maximum 12
                // and reach 10, and completion then sets it to 12.
                progressBar.Maximum = (int)(1.2 * emlFiles.Length); // considers the subject fields

                bgwReader.RunWorkerAsync();
            }
        }

        private void bgwReader_DoWork(object sender, DoWorkEventArgs e)
        {
            foreach (String file in emlFiles)
            {
                // Cancellation is checked before each file, so a file already being parsed still
                // finishes.
                if (bgwReader.CancellationPending)
                {
                    e.Cancel = true;
                    break;
                }
                // Runs on the worker thread; an exception here ends the loop and arrives as
                // e.Error in RunWorkerCompleted.
                EmailMessage email = emailProcessor.GetMessage(file);

                // adds to list
                emailList.Add(email);

                // counts elements
                msgCounter.Total++;
                // Includes Items[0], so a message with two attachments adds 3.
                docCounter.Total += email.Items.Count;

                // updates progressbar
                bgwReader.ReportProgress(1, email.Items[0].Name);
            }
        }

        private void bgwReader_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // ProgressPercentage carries the step of 1 from DoWork, not a percentage; UserState is
            // the message name.
            progressBar.Value += e.ProgressPercentage;
            statusLabel.Text = Properties.Resources.Main_AnalyzingSingleMsg + " \"" + (String)e.UserState + "\"";
        }

        private void bgwReader_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (forceClose)
            {
                // Deferred close from FormClosing: dispose and close without building the tree.
                MessageBox.Show(Properties.Resources.Main_AppForceClose, Properties.Resources.Main_AppForceCloseCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                log.Warn(Properties.Resources.Main_AppForceClose);

                treeGridView.Dispose();
                emailProcessor.Dispose();
                Close();
            }
            else
            {
                contextMenu.Enabled = true;
                treeGridView.Enabled = true;

                // On error the previous tree is left in place while emailList holds only the files
                // read before the failure.
                if (e.Error != null)
                {
                    log.Error(e.Error.Message, e.Error);
                    MessageBox.Show(e.Error.Message, Properties.Resources.Main_ErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);   
                }
                else
                {
                    // Filtering runs before rows are built, so the tree shows the filtered item
                    // lists that GetChanges later indexes.
                    emailProcessor.Batch_AttachmentsFiltering(emailList, profile.EmbeddedAttachments);

                    treeGridView.Nodes.Clear(); // refresh treeview
                    // loop through e-mail messages

                    foreach (EmailMessage email in emailList)
                    {
                        DataGridViewComboBoxCell cboCELL = new DataGridViewComboBoxCell();
                        // Each row gets its own combo cell bound to the shared list; the default
                        // DocTypeName may be null.
                        cboCELL.DataSource = itemsMessageDocTypes;

                        if (cboCELL.DataSource != null)
                            cboCELL.Value = email.Items[0].DocTypeName; // fill in the default value of the drop-list (can be null)

                        // The values fill the checkbox and subject columns; the checkbox is then
                        // overwritten with IsValid.
                        TreeGridNode parent = treeGridView.Nodes.Add(true, email.Items[0].Name);
                        // Indexes into the designer's image list: 0 for messages, 1 for
                        // attachments.
                        parent.ImageIndex = 0;

                        // Replaces the column's default cell with the bound combo for this row.
                        parent.Cells[col_DOCTYPE] = cboCELL;
                        parent.Cells[col_CHECKBOX].Value = email.Items[0].IsValid;

                        // loop through attachments of this e-mail message
                        for (int i = 1; i < email.Items.Count; i++)
                        {
                            EmailItem attachment = email.Items[i];

                            // creates combo with doc types
                            DataGridViewComboBoxCell cboCELLA = new DataGridViewComboBoxCell();
                            // Attachments offer a separate doc type list from messages.
                            cboCELLA.DataSource = itemsAttachDocTypes;

                            if (cboCELLA.DataSource != null)
                                cboCELLA.Value = attachment.DocTypeName; // fill in the default value of the drop-list (can be null)

                            // Child order matches Items[1..], which GetChanges relies on.
                            TreeGridNode child = parent.Nodes.Add(true, attachment.Name);
                            child.ImageIndex = 1;

                            child.Cells[col_DOCTYPE] = cboCELLA;
                            child.Cells[col_CHECKBOX].Value = attachment.IsValid;
                        }

                        // expands node, if there are attachments
                        if (parent.Nodes.Count > 0)
                        {
                            parent.Expand();
                        }
                    }

                    // Fills the bar to its end, since per-file steps never reach Maximum.
                    progressBar.Value = progressBar.Maximum;
                    statusLabel.Text = "";

                    // A cancelled read still shows the messages parsed before cancellation.
                    if (e.Cancelled)
                    {
                        log.Info(Properties.Resources.Main_AnalyzeCancel);
                    }
                    else
                    {
                        log.Info(Properties.Resources.Main_AnalyzeComplete);
                    }
                }

                // hides progressbar
                progressBar.Value = 0;
                // Runs on both the error and success paths.
                progressBar.Visible = false;

                // repaints datagrid
                if (treeGridView.Nodes.Count > 0)
                {
                    // Hiding and showing the first node forces the grid to repaint; it is then
                    // deselected.
                    treeGridView.Nodes[0].Visible = false;
                    treeGridView.Nodes[0].Visible = true;
                    treeGridView.Nodes[0].Selected = false;
                }
                else
                {
                    // With no rows left, the warning tells a cancelled read apart from a folder
                    // with no messages.
                    if (e.Cancelled)
                    {
                        MessageBox.Show(Properties.Resources.Main_AnalyzeCancel, Properties.Resources.Main_WarnCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    else
                    {
                        MessageBox.Show(Properties.Resources.Main_NoMsg, Properties.Resources.Main_WarnCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }

                // restores main form buttons
                btnCancel.Text = Properties.Resources.Main_BtnCaption2;
                statusLabel.Text = "";
                // The export button stays disabled for the whole read and is re-enabled here only
                // if a vault and message doc types are present.
                UpdateCaptionAndExportButton();
            }
        }

        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            treeGridView.SelectAll();
            Validate();
        }

        private void markAsExportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Ticks each selected row and its direct children; deselected children of a selected
            // parent are ticked too.
            foreach (DataGridViewRow r in treeGridView.SelectedRows)
            {
                r.Cells[col_CHECKBOX].Value = true;
                TreeGridNode parent = treeGridView.GetNodeForRow(r);
                foreach (TreeGridNode node in parent.Nodes)
                {
                    node.Cells[col_CHECKBOX].Value = true;
                }
            }
        }

        private void markAsDoNotExportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow r in treeGridView.SelectedRows)
            {
                // Same traversal as marking for export, but clears the ticks.
                r.Cells[col_CHECKBOX].Value = false;
                TreeGridNode parent = treeGridView.GetNodeForRow(r);
                foreach (TreeGridNode node in parent.Nodes)
                {
                    node.Cells[col_CHECKBOX].Value = false;
                }
            }
        }

        private void toggleExpansionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Expands or collapses only the top-level nodes, then flips the stored state.
            if (collapsed)
            {
                foreach (TreeGridNode node in treeGridView.Nodes)
                {
                    node.Expand();
                }

                collapsed = false;
            }
            else
            {
                foreach (TreeGridNode node in treeGridView.Nodes)
                {
                    node.Collapse();
                }

                collapsed = true;
            }
        }
    }
}
