namespace FenveTor.AssetManagement.UI.WhereUsed
{
    partial class ManageWhereUsedForm
    {
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ManageWhereUsedForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.splitContainer3 = new System.Windows.Forms.SplitContainer();
            this.documentNameTextBox = new System.Windows.Forms.TextBox();
            this.lbName = new System.Windows.Forms.Label();
            this.descriptionTextBox = new System.Windows.Forms.TextBox();
            this.descriptionSearchScopeLabel = new System.Windows.Forms.Label();
            this.globalSearchScopeLabel = new System.Windows.Forms.Label();
            this.chkEnableFiltering = new System.Windows.Forms.CheckBox();
            this.nextButton = new System.Windows.Forms.Button();
            this.findButton = new System.Windows.Forms.Button();
            this.documentTypeComboBox = new System.Windows.Forms.ComboBox();
            this.lbIndication = new System.Windows.Forms.Label();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.foundDataGridView = new System.Windows.Forms.DataGridView();
            this.foundStatusImageColumn = new System.Windows.Forms.DataGridViewImageColumn();
            this.foundBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.createLinkButton = new System.Windows.Forms.Button();
            this.showAllFoundLabel = new System.Windows.Forms.LinkLabel();
            this.foundItemCounterLabel = new System.Windows.Forms.Label();
            this.referencedDataGridView = new System.Windows.Forms.DataGridView();
            this.referencedStatusImageColumn = new System.Windows.Forms.DataGridViewImageColumn();
            this.referencedBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.showAllReferencedLabel = new System.Windows.Forms.LinkLabel();
            this.referencedItemCounterLabel = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.closeButton = new System.Windows.Forms.Button();
            this.removeLinkButton = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).BeginInit();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.foundDataGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.foundBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.referencedDataGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.referencedBindingSource)).BeginInit();
            this.panel1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this.splitContainer3);
            resources.ApplyResources(this.splitContainer2.Panel1, "splitContainer2.Panel1");
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.chkEnableFiltering);
            this.splitContainer2.Panel2.Controls.Add(this.nextButton);
            this.splitContainer2.Panel2.Controls.Add(this.findButton);
            this.splitContainer2.Panel2.Controls.Add(this.documentTypeComboBox);
            this.splitContainer2.Panel2.Controls.Add(this.lbIndication);
            resources.ApplyResources(this.splitContainer2.Panel2, "splitContainer2.Panel2");
            // 
            // splitContainer3
            // 
            resources.ApplyResources(this.splitContainer3, "splitContainer3");
            this.splitContainer3.Name = "splitContainer3";
            // 
            // splitContainer3.Panel1
            // 
            this.splitContainer3.Panel1.Controls.Add(this.documentNameTextBox);
            this.splitContainer3.Panel1.Controls.Add(this.lbName);
            resources.ApplyResources(this.splitContainer3.Panel1, "splitContainer3.Panel1");
            // 
            // splitContainer3.Panel2
            // 
            this.splitContainer3.Panel2.Controls.Add(this.descriptionTextBox);
            this.splitContainer3.Panel2.Controls.Add(this.descriptionSearchScopeLabel);
            this.splitContainer3.Panel2.Controls.Add(this.globalSearchScopeLabel);
            resources.ApplyResources(this.splitContainer3.Panel2, "splitContainer3.Panel2");
            // 
            // documentNameTextBox
            // 
            resources.ApplyResources(this.documentNameTextBox, "documentNameTextBox");
            this.documentNameTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::FenveTor.AssetManagement.UI.WhereUsed.Properties.Settings.Default, "SearchParameter_DocumentName", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.documentNameTextBox.Name = "documentNameTextBox";
            this.documentNameTextBox.Text = global::FenveTor.AssetManagement.UI.WhereUsed.Properties.Settings.Default.SearchParameter_DocumentName;
            // 
            // lbName
            // 
            resources.ApplyResources(this.lbName, "lbName");
            this.lbName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbName.Name = "lbName";
            // 
            // descriptionTextBox
            // 
            resources.ApplyResources(this.descriptionTextBox, "descriptionTextBox");
            this.descriptionTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::FenveTor.AssetManagement.UI.WhereUsed.Properties.Settings.Default, "SearchParameter_Description", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.descriptionTextBox.Name = "descriptionTextBox";
            this.descriptionTextBox.Text = global::FenveTor.AssetManagement.UI.WhereUsed.Properties.Settings.Default.SearchParameter_Description;
            // 
            // descriptionSearchScopeLabel
            // 
            resources.ApplyResources(this.descriptionSearchScopeLabel, "descriptionSearchScopeLabel");
            this.descriptionSearchScopeLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.descriptionSearchScopeLabel.Name = "descriptionSearchScopeLabel";
            // 
            // globalSearchScopeLabel
            // 
            resources.ApplyResources(this.globalSearchScopeLabel, "globalSearchScopeLabel");
            this.globalSearchScopeLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.globalSearchScopeLabel.Name = "globalSearchScopeLabel";
            // 
            // chkEnableFiltering
            // 
            resources.ApplyResources(this.chkEnableFiltering, "chkEnableFiltering");
            this.chkEnableFiltering.Name = "chkEnableFiltering";
            this.chkEnableFiltering.UseVisualStyleBackColor = true;
            this.chkEnableFiltering.CheckedChanged += new System.EventHandler(this.chkEnableFiltering_CheckedChanged);
            // 
            // nextButton
            // 
            resources.ApplyResources(this.nextButton, "nextButton");
            this.nextButton.Name = "nextButton";
            this.nextButton.UseVisualStyleBackColor = true;
            this.nextButton.Click += new System.EventHandler(this.nextButton_Click);
            // 
            // findButton
            // 
            resources.ApplyResources(this.findButton, "findButton");
            this.findButton.Name = "findButton";
            this.findButton.UseVisualStyleBackColor = true;
            this.findButton.Click += new System.EventHandler(this.findButton_Click);
            // 
            // documentTypeComboBox
            // 
            this.documentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.documentTypeComboBox, "documentTypeComboBox");
            this.documentTypeComboBox.FormattingEnabled = true;
            this.documentTypeComboBox.Name = "documentTypeComboBox";
            // 
            // lbIndication
            // 
            resources.ApplyResources(this.lbIndication, "lbIndication");
            this.lbIndication.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbIndication.Name = "lbIndication";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.foundDataGridView);
            this.splitContainer1.Panel1.Controls.Add(this.createLinkButton);
            this.splitContainer1.Panel1.Controls.Add(this.showAllFoundLabel);
            this.splitContainer1.Panel1.Controls.Add(this.foundItemCounterLabel);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.referencedDataGridView);
            this.splitContainer1.Panel2.Controls.Add(this.showAllReferencedLabel);
            this.splitContainer1.Panel2.Controls.Add(this.referencedItemCounterLabel);
            this.splitContainer1.Panel2.Controls.Add(this.panel1);
            // 
            // foundDataGridView
            // 
            this.foundDataGridView.AllowUserToAddRows = false;
            this.foundDataGridView.AllowUserToDeleteRows = false;
            this.foundDataGridView.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.Lavender;
            this.foundDataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.foundDataGridView, "foundDataGridView");
            this.foundDataGridView.AutoGenerateColumns = false;
            this.foundDataGridView.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.foundDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.foundDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.foundDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.foundStatusImageColumn});
            this.foundDataGridView.DataSource = this.foundBindingSource;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.foundDataGridView.DefaultCellStyle = dataGridViewCellStyle3;
            this.foundDataGridView.GridColor = System.Drawing.SystemColors.ControlLight;
            this.foundDataGridView.Name = "foundDataGridView";
            this.foundDataGridView.ReadOnly = true;
            this.foundDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.foundDataGridView.RowTemplate.Height = 24;
            this.foundDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.foundDataGridView.VirtualMode = true;
            this.foundDataGridView.CellErrorTextNeeded += new System.Windows.Forms.DataGridViewCellErrorTextNeededEventHandler(this.foundDataGridView_CellErrorTextNeeded);
            this.foundDataGridView.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.foundDataGridView_CellFormatting);
            this.foundDataGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.foundDataGridView_CellMouseDoubleClick);
            this.foundDataGridView.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.foundDataGridView_CellValueNeeded);
            this.foundDataGridView.ColumnAdded += new System.Windows.Forms.DataGridViewColumnEventHandler(this.foundDataGridView_ColumnAdded);
            this.foundDataGridView.ColumnWidthChanged += new System.Windows.Forms.DataGridViewColumnEventHandler(this.foundDataGridView_ColumnWidthChanged);
            this.foundDataGridView.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.foundDataGridView_DataBindingComplete);
            this.foundDataGridView.SelectionChanged += new System.EventHandler(this.foundDataGridView_SelectionChanged);
            // 
            // foundStatusImageColumn
            // 
            dataGridViewCellStyle4.NullValue = null;
            this.foundStatusImageColumn.DefaultCellStyle = dataGridViewCellStyle4;
            this.foundStatusImageColumn.Frozen = true;
            resources.ApplyResources(this.foundStatusImageColumn, "foundStatusImageColumn");
            this.foundStatusImageColumn.Name = "foundStatusImageColumn";
            this.foundStatusImageColumn.ReadOnly = true;
            this.foundStatusImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.foundStatusImageColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // createLinkButton
            // 
            resources.ApplyResources(this.createLinkButton, "createLinkButton");
            this.createLinkButton.Name = "createLinkButton";
            this.createLinkButton.UseVisualStyleBackColor = true;
            this.createLinkButton.Click += new System.EventHandler(this.createLinkButton_Click);
            // 
            // showAllFoundLabel
            // 
            resources.ApplyResources(this.showAllFoundLabel, "showAllFoundLabel");
            this.showAllFoundLabel.Name = "showAllFoundLabel";
            this.showAllFoundLabel.TabStop = true;
            this.showAllFoundLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.labShowAllFound_LinkClicked);
            // 
            // foundItemCounterLabel
            // 
            resources.ApplyResources(this.foundItemCounterLabel, "foundItemCounterLabel");
            this.foundItemCounterLabel.Name = "foundItemCounterLabel";
            // 
            // referencedDataGridView
            // 
            this.referencedDataGridView.AllowUserToAddRows = false;
            this.referencedDataGridView.AllowUserToDeleteRows = false;
            this.referencedDataGridView.AllowUserToResizeRows = false;
            dataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
            this.referencedDataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources(this.referencedDataGridView, "referencedDataGridView");
            this.referencedDataGridView.AutoGenerateColumns = false;
            this.referencedDataGridView.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.referencedDataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle6;
            this.referencedDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.referencedDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.referencedStatusImageColumn});
            this.referencedDataGridView.DataSource = this.referencedBindingSource;
            this.referencedDataGridView.GridColor = System.Drawing.SystemColors.ControlLight;
            this.referencedDataGridView.Name = "referencedDataGridView";
            this.referencedDataGridView.ReadOnly = true;
            this.referencedDataGridView.RowTemplate.Height = 24;
            this.referencedDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.referencedDataGridView.VirtualMode = true;
            this.referencedDataGridView.CellErrorTextNeeded += new System.Windows.Forms.DataGridViewCellErrorTextNeededEventHandler(this.referencedDataGridView_CellErrorTextNeeded);
            this.referencedDataGridView.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.referencedDataGridView_CellFormatting);
            this.referencedDataGridView.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.referencedDataGridView_CellValueNeeded);
            this.referencedDataGridView.ColumnAdded += new System.Windows.Forms.DataGridViewColumnEventHandler(this.referencedDataGridView_ColumnAdded);
            this.referencedDataGridView.ColumnWidthChanged += new System.Windows.Forms.DataGridViewColumnEventHandler(this.referencedDataGridView_ColumnWidthChanged);
            this.referencedDataGridView.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.referencedDataGridView_DataBindingComplete);
            this.referencedDataGridView.SelectionChanged += new System.EventHandler(this.referencedDataGridView_SelectionChanged);
            // 
            // referencedStatusImageColumn
            // 
            dataGridViewCellStyle7.NullValue = null;
            this.referencedStatusImageColumn.DefaultCellStyle = dataGridViewCellStyle7;
            this.referencedStatusImageColumn.Frozen = true;
            resources.ApplyResources(this.referencedStatusImageColumn, "referencedStatusImageColumn");
            this.referencedStatusImageColumn.Name = "referencedStatusImageColumn";
            this.referencedStatusImageColumn.ReadOnly = true;
            this.referencedStatusImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // showAllReferencedLabel
            // 
            resources.ApplyResources(this.showAllReferencedLabel, "showAllReferencedLabel");
            this.showAllReferencedLabel.Name = "showAllReferencedLabel";
            this.showAllReferencedLabel.TabStop = true;
            this.showAllReferencedLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.labShowAllCurrent_LinkClicked);
            // 
            // referencedItemCounterLabel
            // 
            resources.ApplyResources(this.referencedItemCounterLabel, "referencedItemCounterLabel");
            this.referencedItemCounterLabel.Name = "referencedItemCounterLabel";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.closeButton);
            this.panel1.Controls.Add(this.removeLinkButton);
            this.panel1.Name = "panel1";
            // 
            // closeButton
            // 
            this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.closeButton, "closeButton");
            this.closeButton.Name = "closeButton";
            this.closeButton.UseVisualStyleBackColor = true;
            // 
            // removeLinkButton
            // 
            resources.ApplyResources(this.removeLinkButton, "removeLinkButton");
            this.removeLinkButton.Name = "removeLinkButton";
            this.removeLinkButton.UseVisualStyleBackColor = true;
            this.removeLinkButton.Click += new System.EventHandler(this.removeLinkButton_Click);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.splitContainer2);
            this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // ManageWhereUsedForm
            // 
            this.AcceptButton = this.findButton;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.CancelButton = this.closeButton;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.groupBox1);
            this.Name = "ManageWhereUsedForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ManageWhereUsedForm_FormClosing);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
            this.splitContainer2.ResumeLayout(false);
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel1.PerformLayout();
            this.splitContainer3.Panel2.ResumeLayout(false);
            this.splitContainer3.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).EndInit();
            this.splitContainer3.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.foundDataGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.foundBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.referencedDataGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.referencedBindingSource)).EndInit();
            this.panel1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button closeButton;
        private System.Windows.Forms.DataGridView foundDataGridView;
        private System.Windows.Forms.Button createLinkButton;
        private System.Windows.Forms.DataGridView referencedDataGridView;
        private System.Windows.Forms.Button removeLinkButton;
        private System.Windows.Forms.Button findButton;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.Label descriptionSearchScopeLabel;
        private System.Windows.Forms.Label lbIndication;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label lbName;
        private System.Windows.Forms.ComboBox documentTypeComboBox;
        private System.Windows.Forms.TextBox descriptionTextBox;
        private System.Windows.Forms.TextBox documentNameTextBox;
        private System.Windows.Forms.BindingSource referencedBindingSource;
        private System.Windows.Forms.BindingSource foundBindingSource;
        private System.Windows.Forms.LinkLabel showAllFoundLabel;
        private System.Windows.Forms.LinkLabel showAllReferencedLabel;
        private System.Windows.Forms.SplitContainer splitContainer2;
        private System.Windows.Forms.SplitContainer splitContainer3;
        private System.Windows.Forms.Label globalSearchScopeLabel;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button nextButton;
        private System.Windows.Forms.DataGridViewImageColumn foundStatusImageColumn;
        private System.Windows.Forms.DataGridViewImageColumn referencedStatusImageColumn;
        private System.Windows.Forms.Label foundItemCounterLabel;
        private System.Windows.Forms.Label referencedItemCounterLabel;
        private System.Windows.Forms.CheckBox chkEnableFiltering;
    }
}
