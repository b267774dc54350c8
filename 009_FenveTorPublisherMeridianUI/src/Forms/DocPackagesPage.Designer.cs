using FenveTor.Publisher.MeridianUI.Properties;

namespace FenveTor.Publisher.MeridianUI.Forms
{
    partial class DocPackagesPage 
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing){
            if (disposing && (components != null)){
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent(){
            this.components = new System.ComponentModel.Container();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.clName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clCreated = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clJob = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clRecipient = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clCompany = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.OpenPackageMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OpenPackageInPortalMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // dataGridView1
            // 
            this.dataGridView1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clName,
            this.clType,
            this.clStatus,
            this.clDescription,
            this.clCreated,
            this.clJob,
            this.clRecipient,
            this.clCompany});
            this.dataGridView1.Location = new System.Drawing.Point(3, 3);
            this.dataGridView1.MultiSelect = false;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.RowHeadersWidth = 51;
            this.dataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridView1.Size = new System.Drawing.Size(483, 368);
            this.dataGridView1.TabIndex = 0;
            this.dataGridView1.CellContextMenuStripNeeded += new System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventHandler(this.dataGridView1_CellContextMenuStripNeeded);
            this.dataGridView1.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView1_CellMouseDown);
            this.dataGridView1.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dataGridView1_CellFormatting);
            this.dataGridView1.SelectionChanged += new System.EventHandler(this.DataGridView1_SelectionChanged);
            // 
            // clName
            // 
            this.clName.DataPropertyName = "Name";
            this.clName.HeaderText = "Name";
            this.clName.MinimumWidth = 6;
            this.clName.Name = "clName";
            this.clName.ReadOnly = true;
            // 
            // clType
            // 
            this.clType.DataPropertyName = "Type";
            this.clType.HeaderText = "Type";
            this.clName.MinimumWidth = 6;
            this.clType.Name = "clType";
            this.clType.ReadOnly = true;
            // 
            // clStatus
            // 
            this.clStatus.DataPropertyName = "Status";
            this.clStatus.HeaderText = "Status";
            this.clName.MinimumWidth = 6;
            this.clStatus.Name = "clStatus";
            this.clStatus.ReadOnly = true;
            // 
            // clDescription
            // 
            this.clDescription.DataPropertyName = "Description";
            this.clDescription.HeaderText = "Description";
            this.clName.MinimumWidth = 6;
            this.clDescription.Name = "clDescription";
            this.clDescription.ReadOnly = true;
            // 
            // clCreated
            // 
            this.clCreated.DataPropertyName = "Created";
            this.clCreated.HeaderText = "Created";
            this.clName.MinimumWidth = 6;
            this.clCreated.Name = "clCreated";
            this.clCreated.ReadOnly = true;
            // 
            // clJob
            // 
            this.clJob.DataPropertyName = "JobName";
            this.clJob.HeaderText = "Job";
            this.clName.MinimumWidth = 6;
            this.clJob.Name = "clJob";
            this.clJob.ReadOnly = true;
            // 
            // clRecipient
            // 
            this.clRecipient.DataPropertyName = "Recipient";
            this.clRecipient.HeaderText = "Recipient";
            this.clName.MinimumWidth = 6;
            this.clRecipient.Name = "clRecipient";
            this.clRecipient.ReadOnly = true;
            // 
            // clCompany
            // 
            this.clCompany.DataPropertyName = "Company";
            this.clCompany.HeaderText = "Company";
            this.clCompany.MinimumWidth = 6;
            this.clCompany.Name = "clCompany";
            this.clCompany.ReadOnly = true;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.OpenPackageMenuItem,
            this.OpenPackageInPortalMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(175, 52);
            // 
            // OpenPackageMenuItem
            // 
            this.OpenPackageMenuItem.Name = "OpenPackageMenuItem";
            this.OpenPackageMenuItem.Size = new System.Drawing.Size(174, 24);
            this.OpenPackageMenuItem.Text = PublisherMeridianUIResources.ShowPackageCommand_Caption;
            this.OpenPackageMenuItem.Click += new System.EventHandler(this.ShowPackageMenuItem_Click);
            // 
            // OpenPackageInPortalMenuItem
            // 
            this.OpenPackageInPortalMenuItem.Name = "OpenPackageInPortalMenuItem";
            this.OpenPackageInPortalMenuItem.Size = new System.Drawing.Size(150, 24);
            this.OpenPackageInPortalMenuItem.Text = PublisherMeridianUIResources.OpenPackageInPortalCommand_Caption;
            this.OpenPackageInPortalMenuItem.Click += new System.EventHandler(this.OpenPackageInPortalMenuItem_Click);
            // 
            // DocPackagesPage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 17F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Caption = "Export Packages";
            this.Controls.Add(this.dataGridView1);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "DocPackagesPage";
            this.Size = new System.Drawing.Size(489, 374);
            this.VisibilityCheck += new System.EventHandler<System.ComponentModel.CancelEventArgs>(this.DocPackagesPage_VisibilityCheck);
            this.ReadOnlyChanged += new System.EventHandler(this.DocPackagesPage_ReadOnlyChanged);
            this.DataValidating += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageDataValidateEventArgs>(this.DocPackagesPage_DataValidating);
            this.DataValidated += new System.EventHandler(this.DocPackagesPage_DataValidated);
            this.DataInitialize += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs>(this.DocPackagesPage_DataInitialize);
            this.DataRelease += new System.EventHandler(this.DocPackagesPage_DataRelease);
            this.Shown += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs>(this.DocPackagesPage_Shown);
            this.Hidden += new System.EventHandler(this.DocPackagesPage_Hidden);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.DataGridView dataGridView1;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem OpenPackageMenuItem;
        private System.Windows.Forms.ToolStripMenuItem OpenPackageInPortalMenuItem;
        private System.Windows.Forms.DataGridViewTextBoxColumn clName;
        private System.Windows.Forms.DataGridViewTextBoxColumn clType;
        private System.Windows.Forms.DataGridViewTextBoxColumn clStatus;
        private System.Windows.Forms.DataGridViewTextBoxColumn clDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn clCreated;
        private System.Windows.Forms.DataGridViewTextBoxColumn clJob;
        private System.Windows.Forms.DataGridViewTextBoxColumn clRecipient;
        private System.Windows.Forms.DataGridViewTextBoxColumn clCompany;
    }
}
