#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FenveTor.EnterpriseService.Client;
using FenveTor.EnterpriseService.Contracts.DataContracts.Packages;
using FenveTor.InnoCielo.Interop.AMEdm;
using FenveTor.InnoCielo.Interop.AMEdmUI;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.Publisher.MeridianUI.Properties;

#endregion

namespace FenveTor.Publisher.MeridianUI.Forms
{
	[ComVisible(false)]
	public class DocImportPackagesPage : BCExtensionPageControl
	{
		private IContainer components;
		private DataGridView dataGridView1;
		private ContextMenuStrip contextMenuStrip1;
		private ToolStripMenuItem showPackageToolStripMenuItem;
		private DataGridViewTextBoxColumn clName;
		private DataGridViewTextBoxColumn clDescription;
		private DataGridViewTextBoxColumn clCreatedBy;
		private DataGridViewTextBoxColumn clStatus;
		private DataGridViewTextBoxColumn clReceivedDate;
		private DataGridViewTextBoxColumn clStatusMessage;
		private DataGridViewTextBoxColumn clJob;

		public DocImportPackagesPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// A grid row: the package (the context menu reads it) with its creator's name.
		/// </summary>
		private class ImportPackageRow : ImportPackage
		{
			/// <summary>
			/// Filled from a user lookup rather than from the package, and shown by the column
			/// whose DataPropertyName is "CreatedBy".
			/// </summary>
			public string CreatedBy { get; set; }
		}

		private void DocImportPackagesPage_DataInitialize(object sender, InitializeEventArgs e)
		{
		}

		private void DocImportPackagesPage_VisibilityCheck(object sender, CancelEventArgs e)
		{
			var allow = false;

			var metadataService = (IAMMetaDataService) ExtensionHost.ScriptObjects.UnderlyingObject;
			var metadataExtendedService = metadataService.MetaData as InnoCielo.Interop.AMAutoEx.IAEMetaData10;
			// When the metadata object lacks this interface, allow stays false and the page is
			// hidden.
			if (metadataExtendedService != null)
			{
				object value = null;
				var allowResult = metadataExtendedService.FirePageEvent("ImportPackagesPage", 0, ref value);
				// Only a bool result counts; null or any other type hides the page.
				if (allowResult is bool) allow = (bool) allowResult;
			}
			e.Cancel = !allow;
		}

		private void DocImportPackagesPage_Shown(object sender, PageShowEventArgs e)
		{
			string server = null;

			try
			{
				SuspendLayout();
				Cursor = Cursors.WaitCursor;

				string username;
				// server is declared outside the try so the error rows can show it; it stays null
				// when this call throws.
				var serviceHelper = Utils.RepositoryServiceHelper(ExtensionHost.Repository, out server, out username);

				var meridianDocumentID = (ExtensionHost.CurrentObject as BCDocument).GlobalID;
				IList<ImportPackage> ips = serviceHelper.ImportPackageService.GetImportPackagesForMeridianID(meridianDocumentID);

				// Columns bind by DataPropertyName to the row's property names, so
				// renaming one of those properties leaves its column empty.
				dataGridView1.AutoGenerateColumns = false;
				// The error path clears every column, so fewer than two means the designer columns
				// must be put back before packages are bound again.
				if (dataGridView1.ColumnCount < 2)
				{
					dataGridView1.Columns.Clear();
					dataGridView1.Columns.AddRange(clName, clDescription, clCreatedBy, clStatus, clReceivedDate, clStatusMessage, clJob);
				}
				var values = new List<object>();
				// Each package costs one user lookup; a user that isn't found gives a null name
				// and an empty cell. ReceivedDate is shown in local time.
				ips.ToList().ForEach(ip => values.Add(new ImportPackageRow {ID = ip.ID, Name = ip.Name, Description = ip.Description, CreatedBy = serviceHelper.UserManagementService.GetUserByID(ip.CreatedByUserID)?.Name, Status = ip.Status, ReceivedDate = ip.ReceivedDate.ToLocalTime(), StatusMessage = ip.StatusMessage}));
				dataGridView1.DataSource = values;
			}
			catch (Exception ex)
			{
				dataGridView1.AutoGenerateColumns = true;
				dataGridView1.Columns.Clear();
				var message = ex is TimeoutException ? string.Format(PublisherMeridianUIResources.Timeout_ServerNotAvailable, server) : ex.Message;
				var error = new List<object>();
				error.Add(new
						{
							Message = PublisherMeridianUIResources.AccessPackagesFailed
						});
				error.Add(new
						{
							Message = string.Format("Server: \"{0}\"", server)
						});
				error.Add(new
						{
							Message = message
						});
				dataGridView1.DataSource = error;
			}
			finally
			{
				ResumeLayout();
				Cursor = Cursors.Default;
			}
		}


		private void showPackageToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// The context-menu handler made this row current before the menu opened.
			var currentRow = dataGridView1.CurrentRow;

			var uri = "";
			try
			{
				string username, password;
				var serviceHelper = Utils.RepositoryServiceHelper(ExtensionHost.Repository, out username, out password);

				var meridianRootUrl = serviceHelper.ConfigurationService.GetEnterpriseServiceWebRootURL(true);
				// A web root "R" and ID 42 give "R?MOD=IMPORT&HOME=NO&ID=42". uri lives outside
				// the try so the error message shows it, still empty if the failure came earlier.
				uri = string.Format("{0}?MOD=IMPORT&HOME=NO&ID={1}", meridianRootUrl, ((ImportPackage) currentRow.DataBoundItem).ID);
				Process.Start(uri);
			}
			catch (Exception err)
			{
				var errMessage = string.Format(PublisherMeridianUIResources.ShowPackagesFailed, uri, err.Message);
				MessageBox.Show(ExtensionHost, errMessage, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void dataGridView1_CellContextMenuStripNeeded(object sender, DataGridViewCellContextMenuStripNeededEventArgs e)
		{
			// Header cells have index -1 and get no menu.
			if (e.RowIndex < 0 || e.ColumnIndex < 0) return;

			var row = dataGridView1.Rows[e.RowIndex];
			// The message rows from the error path are not ImportPackage objects, so no menu opens
			// on them.
			if (!(row.DataBoundItem is ImportPackage)) return;

			// select the row when the contextmenu appears
			row.Selected = true;
			// Setting CurrentCell makes this row CurrentRow, which the menu's click handler reads.
			dataGridView1.CurrentCell = row.Cells[e.ColumnIndex];

			e.ContextMenuStrip = contextMenuStrip1;
		}

		private void dataGridView1_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
		{
			// Mono's grid never raises CellContextMenuStripNeeded: a right click asks the same handler
			// and the grid shows the menu it gives (none on message rows).
			if (e.Button != MouseButtons.Right) return;
			var needed = new DataGridViewCellContextMenuStripNeededEventArgs(e.ColumnIndex, e.RowIndex);
			dataGridView1_CellContextMenuStripNeeded(sender, needed);
			// Every right click assigns the result, null included, so a menu set by an earlier
			// package row can't stay on for a header or message row.
			dataGridView1.ContextMenuStrip = needed.ContextMenuStrip;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new Container();
			this.dataGridView1 = new DataGridView();
			this.contextMenuStrip1 = new ContextMenuStrip(this.components);
			this.showPackageToolStripMenuItem = new ToolStripMenuItem();
			this.clName = new DataGridViewTextBoxColumn();
			this.clDescription = new DataGridViewTextBoxColumn();
			this.clCreatedBy = new DataGridViewTextBoxColumn();
			this.clStatus = new DataGridViewTextBoxColumn();
			this.clReceivedDate = new DataGridViewTextBoxColumn();
			this.clStatusMessage = new DataGridViewTextBoxColumn();
			this.clJob = new DataGridViewTextBoxColumn();
			((ISupportInitialize) this.dataGridView1).BeginInit();
			this.contextMenuStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// dataGridView1
			// 
			this.dataGridView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.dataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
			this.dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridView1.Columns.AddRange(new DataGridViewColumn[] {this.clName, this.clDescription, this.clCreatedBy, this.clStatus, this.clReceivedDate, this.clStatusMessage, this.clJob});
			this.dataGridView1.Location = new Point(3, 3);
			this.dataGridView1.MultiSelect = false;
			this.dataGridView1.Name = "dataGridView1";
			this.dataGridView1.ReadOnly = true;
			this.dataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.dataGridView1.Size = new Size(420, 297);
			this.dataGridView1.TabIndex = 0;
			this.dataGridView1.CellContextMenuStripNeeded += new DataGridViewCellContextMenuStripNeededEventHandler(this.dataGridView1_CellContextMenuStripNeeded);
			this.dataGridView1.CellMouseDown += new DataGridViewCellMouseEventHandler(this.dataGridView1_CellMouseDown);
			// 
			// contextMenuStrip1
			// 
			this.contextMenuStrip1.Items.AddRange(new ToolStripItem[] {this.showPackageToolStripMenuItem});
			this.contextMenuStrip1.Name = "contextMenuStrip1";
			this.contextMenuStrip1.Size = new Size(151, 26);
			// 
			// showPackageToolStripMenuItem
			// 
			this.showPackageToolStripMenuItem.Name = "showPackageToolStripMenuItem";
			this.showPackageToolStripMenuItem.Size = new Size(150, 22);
			this.showPackageToolStripMenuItem.Text = PublisherMeridianUIResources.ShowPackageCommand_Caption;
			this.showPackageToolStripMenuItem.Click += new EventHandler(this.showPackageToolStripMenuItem_Click);
			// 
			// clName
			// 
			this.clName.DataPropertyName = "Name";
			this.clName.HeaderText = "Name";
			this.clName.Name = "clName";
			this.clName.ReadOnly = true;
			// 
			// clDescription
			// 
			this.clDescription.DataPropertyName = "Description";
			this.clDescription.HeaderText = "Description";
			this.clDescription.Name = "clDescription";
			this.clDescription.ReadOnly = true;
			// 
			// clCreatedBy
			// 
			this.clCreatedBy.DataPropertyName = "CreatedBy";
			this.clCreatedBy.HeaderText = "Created by";
			this.clCreatedBy.Name = "clCreatedBy";
			this.clCreatedBy.ReadOnly = true;
			// 
			// clStatus
			// 
			this.clStatus.DataPropertyName = "Status";
			this.clStatus.HeaderText = "Status";
			this.clStatus.Name = "clStatus";
			this.clStatus.ReadOnly = true;
			// 
			// clReceivedDate
			// 
			this.clReceivedDate.DataPropertyName = "ReceivedDate";
			this.clReceivedDate.HeaderText = "Received Date";
			this.clReceivedDate.Name = "clReceivedDate";
			this.clReceivedDate.ReadOnly = true;
			// 
			// clStatusMessage
			// 
			this.clStatusMessage.DataPropertyName = "StatusMessage";
			this.clStatusMessage.HeaderText = "Status Message";
			this.clStatusMessage.Name = "clStatusMessage";
			this.clStatusMessage.ReadOnly = true;
			// 
			// clJob
			// 
			this.clJob.DataPropertyName = "Job";
			this.clJob.HeaderText = "Job";
			this.clJob.Name = "clJob";
			this.clJob.ReadOnly = true;
			// 
			// DocImportPackagesPage
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Caption = "Import Packages";
			this.Controls.Add(this.dataGridView1);
			this.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte) (204)));
			this.Name = "DocImportPackagesPage";
			this.Size = new Size(426, 303);
			this.VisibilityCheck += new EventHandler<CancelEventArgs>(this.DocImportPackagesPage_VisibilityCheck);
			this.DataInitialize += new EventHandler<InitializeEventArgs>(this.DocImportPackagesPage_DataInitialize);
			this.Shown += new EventHandler<PageShowEventArgs>(this.DocImportPackagesPage_Shown);
			((ISupportInitialize) this.dataGridView1).EndInit();
			this.contextMenuStrip1.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
