namespace LotusManagerUI
{
    partial class LotusManagerMainForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LotusManagerMainForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.treeGridView = new AdvancedDataGridView.TreeGridView();
            this.contextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.markAsImportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.markAsDoNotImportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toggleExpansionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.cancelToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.statusStrip = new System.Windows.Forms.StatusStrip();
            this.statusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.btnExport = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.bgwReader = new System.ComponentModel.BackgroundWorker();
            this.btnVault = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.treeGridView)).BeginInit();
            this.contextMenu.SuspendLayout();
            this.statusStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeGridView
            // 
            resources.ApplyResources(this.treeGridView, "treeGridView");
            this.treeGridView.AllowUserToAddRows = false;
            this.treeGridView.AllowUserToDeleteRows = false;
            this.treeGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.treeGridView.BackgroundColor = System.Drawing.SystemColors.ControlLightLight;
            this.treeGridView.ContextMenuStrip = this.contextMenu;
            this.treeGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.treeGridView.ImageList = this.imageList;
            this.treeGridView.Name = "treeGridView";
            this.treeGridView.RowHeadersVisible = false;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightSteelBlue;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
            this.treeGridView.RowsDefaultCellStyle = dataGridViewCellStyle1;
            this.treeGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.treeGridView.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.treeGridView_EditingControlShowing);
            // 
            // contextMenu
            // 
            resources.ApplyResources(this.contextMenu, "contextMenu");
            this.contextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.selectAllToolStripMenuItem,
            this.markAsImportToolStripMenuItem,
            this.markAsDoNotImportToolStripMenuItem,
            this.toggleExpansionToolStripMenuItem,
            this.toolStripSeparator1,
            this.cancelToolStripMenuItem});
            this.contextMenu.Name = "contextMenu";
            // 
            // selectAllToolStripMenuItem
            // 
            resources.ApplyResources(this.selectAllToolStripMenuItem, "selectAllToolStripMenuItem");
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            // 
            // markAsImportToolStripMenuItem
            // 
            resources.ApplyResources(this.markAsImportToolStripMenuItem, "markAsImportToolStripMenuItem");
            this.markAsImportToolStripMenuItem.Name = "markAsImportToolStripMenuItem";
            this.markAsImportToolStripMenuItem.Click += new System.EventHandler(this.markAsExportToolStripMenuItem_Click);
            // 
            // markAsDoNotImportToolStripMenuItem
            // 
            resources.ApplyResources(this.markAsDoNotImportToolStripMenuItem, "markAsDoNotImportToolStripMenuItem");
            this.markAsDoNotImportToolStripMenuItem.Name = "markAsDoNotImportToolStripMenuItem";
            this.markAsDoNotImportToolStripMenuItem.Click += new System.EventHandler(this.markAsDoNotExportToolStripMenuItem_Click);
            // 
            // toggleExpansionToolStripMenuItem
            // 
            resources.ApplyResources(this.toggleExpansionToolStripMenuItem, "toggleExpansionToolStripMenuItem");
            this.toggleExpansionToolStripMenuItem.Name = "toggleExpansionToolStripMenuItem";
            this.toggleExpansionToolStripMenuItem.Click += new System.EventHandler(this.toggleExpansionToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            // 
            // cancelToolStripMenuItem
            // 
            resources.ApplyResources(this.cancelToolStripMenuItem, "cancelToolStripMenuItem");
            this.cancelToolStripMenuItem.Name = "cancelToolStripMenuItem";
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "IPML.ICO");
            this.imageList.Images.SetKeyName(1, "Doc-Download.ico");
            // 
            // statusStrip
            // 
            resources.ApplyResources(this.statusStrip, "statusStrip");
            this.statusStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.statusLabel});
            this.statusStrip.Name = "statusStrip";
            // 
            // statusLabel
            // 
            resources.ApplyResources(this.statusLabel, "statusLabel");
            this.statusLabel.Name = "statusLabel";
            this.statusLabel.Spring = true;
            // 
            // progressBar
            // 
            resources.ApplyResources(this.progressBar, "progressBar");
            this.progressBar.ForeColor = System.Drawing.SystemColors.Desktop;
            this.progressBar.Name = "progressBar";
            this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            // 
            // btnExport
            // 
            resources.ApplyResources(this.btnExport, "btnExport");
            this.btnExport.Name = "btnExport";
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // bgwReader
            // 
            this.bgwReader.WorkerReportsProgress = true;
            this.bgwReader.WorkerSupportsCancellation = true;
            this.bgwReader.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgwReader_DoWork);
            this.bgwReader.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgwReader_ProgressChanged);
            this.bgwReader.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgwReader_RunWorkerCompleted);
            // 
            // btnVault
            // 
            resources.ApplyResources(this.btnVault, "btnVault");
            this.btnVault.Name = "btnVault";
            this.btnVault.UseVisualStyleBackColor = true;
            this.btnVault.Click += new System.EventHandler(this.btnVault_Click);
            // 
            // LotusManagerMainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnVault);
            this.Controls.Add(this.btnExport);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.progressBar);
            this.Controls.Add(this.statusStrip);
            this.Controls.Add(this.treeGridView);
            this.Name = "LotusManagerMainForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.LotusManagerMainForm_FormClosing);
            this.Load += new System.EventHandler(this.LotusManagerMainForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.treeGridView)).EndInit();
            this.contextMenu.ResumeLayout(false);
            this.statusStrip.ResumeLayout(false);
            this.statusStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private AdvancedDataGridView.TreeGridView treeGridView;
        private System.Windows.Forms.StatusStrip statusStrip;
        private System.Windows.Forms.ToolStripStatusLabel statusLabel;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Button btnExport;
        private System.Windows.Forms.Button btnCancel;
        private System.ComponentModel.BackgroundWorker bgwReader;
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.ContextMenuStrip contextMenu;
        private System.Windows.Forms.ToolStripMenuItem toggleExpansionToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem markAsImportToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem cancelToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem markAsDoNotImportToolStripMenuItem;
        private System.Windows.Forms.Button btnVault;
    }
}
