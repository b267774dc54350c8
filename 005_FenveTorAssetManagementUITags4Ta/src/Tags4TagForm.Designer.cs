using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using FenveTor.InnoCielo.Meridian.Design;

namespace FenveTor.AssetManagement.UI.Tags4Tag
{
	partial class Tags4TagForm
	{
        /// <summary> 
        /// Required designer variable.
        /// </summary>
		private IContainer components = null;

        private Button propertiesButton;
        private ImageList tagStateIimageList;
		private LinkLabel showAllLabel;
        private Button manageLinksButton;
        private Button openInMaximoButton;
		private Button reportButton;
		private Button goToObjectButton;
        private DataGridView referencedDataGridView;
		private BindingSource bindingSource;
		private DataGridViewImageColumn referencedStatusImageColumn;
		private DataGridViewImageColumn referencedDirectionIconColumn;
        private Label label4;
        private Label label3;
        private Label label2;
        private Label label1;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
        	components = new Container();
        	var resources = new System.ComponentModel.ComponentResourceManager(typeof(Tags4TagForm));
        	var grayAlternatingRowsCellStyle = new DataGridViewCellStyle();
        	var columnHeadersCellStyle = new DataGridViewCellStyle();
        	var rowHeadersCellStyle = new DataGridViewCellStyle();
        	this.propertiesButton = new Button();
        	this.tagStateIimageList = new ImageList(this.components);
        	this.showAllLabel = new LinkLabel();
        	this.manageLinksButton = new Button();
        	this.openInMaximoButton = new Button();
        	this.reportButton = new Button();
        	this.goToObjectButton = new Button();
        	this.referencedDataGridView = new DataGridView();
        	this.referencedStatusImageColumn = new DataGridViewImageColumn();
        	this.referencedDirectionIconColumn = new DataGridViewImageColumn();
        	this.bindingSource = new BindingSource(this.components);
        	this.label4 = new Label();
        	this.label3 = new Label();
        	this.label2 = new Label();
        	this.label1 = new Label();
        	((System.ComponentModel.ISupportInitialize)(this.referencedDataGridView)).BeginInit();
        	((System.ComponentModel.ISupportInitialize)(this.bindingSource)).BeginInit();
        	this.SuspendLayout();
        	// 
        	// propertiesButton
        	// 
        	resources.ApplyResources(this.propertiesButton, "propertiesButton");
        	this.propertiesButton.Name = "propertiesButton";
        	this.propertiesButton.UseVisualStyleBackColor = true;
        	this.propertiesButton.Click += new System.EventHandler(this.propertiesButton_Click);
        	// 
        	// tagStateIimageList
        	// 
        	this.tagStateIimageList.ImageStream = ((ImageListStreamer)(resources.GetObject("tagStateIimageList.ImageStream")));
        	this.tagStateIimageList.TransparentColor = Color.Transparent;
        	this.tagStateIimageList.Images.SetKeyName(0, "Regular");
        	// 
        	// showAllLabel
        	// 
        	resources.ApplyResources(this.showAllLabel, "showAllLabel");
        	this.showAllLabel.Name = "showAllLabel";
        	this.showAllLabel.TabStop = true;
        	this.showAllLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(this.showAllLabel_LinkClicked);
        	// 
        	// manageLinksButton
        	// 
        	resources.ApplyResources(this.manageLinksButton, "manageLinksButton");
        	this.manageLinksButton.Name = "manageLinksButton";
        	this.manageLinksButton.UseVisualStyleBackColor = true;
        	this.manageLinksButton.Click += new System.EventHandler(this.manageLinksButton_Click);
        	// 
        	// openInMaximoButton
        	// 
        	resources.ApplyResources(this.openInMaximoButton, "openInMaximoButton");
        	this.openInMaximoButton.Name = "openInMaximoButton";
        	this.openInMaximoButton.UseVisualStyleBackColor = true;
        	// 
        	// reportButton
        	// 
        	resources.ApplyResources(this.reportButton, "reportButton");
        	this.reportButton.Name = "reportButton";
        	this.reportButton.UseVisualStyleBackColor = true;
        	this.reportButton.Click += new System.EventHandler(this.reportButton_Click);
        	// 
        	// goToObjectButton
        	// 
        	resources.ApplyResources(this.goToObjectButton, "goToObjectButton");
        	this.goToObjectButton.Name = "goToObjectButton";
        	this.goToObjectButton.UseVisualStyleBackColor = true;
        	this.goToObjectButton.Click += new System.EventHandler(this.goToObjectButton_Click);
        	// 
        	// referencedDataGridView
        	// 
        	this.referencedDataGridView.AllowUserToAddRows = false;
        	this.referencedDataGridView.AllowUserToDeleteRows = false;
        	this.referencedDataGridView.AllowUserToResizeRows = false;
        	grayAlternatingRowsCellStyle.BackColor = Color.FromArgb(224, 224, 224);
        	this.referencedDataGridView.AlternatingRowsDefaultCellStyle = grayAlternatingRowsCellStyle;
        	resources.ApplyResources(this.referencedDataGridView, "referencedDataGridView");
        	this.referencedDataGridView.AutoGenerateColumns = false;
        	this.referencedDataGridView.BackgroundColor = SystemColors.Window;
        	this.referencedDataGridView.BorderStyle = BorderStyle.Fixed3D;
        	columnHeadersCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
        	columnHeadersCellStyle.BackColor = SystemColors.Control;
        	columnHeadersCellStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
        	columnHeadersCellStyle.ForeColor = SystemColors.WindowText;
        	columnHeadersCellStyle.SelectionBackColor = SystemColors.Highlight;
        	columnHeadersCellStyle.SelectionForeColor = SystemColors.HighlightText;
        	columnHeadersCellStyle.WrapMode = DataGridViewTriState.False;
        	this.referencedDataGridView.ColumnHeadersDefaultCellStyle = columnHeadersCellStyle;
        	this.referencedDataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
        	this.referencedDataGridView.Columns.AddRange(new DataGridViewColumn[] {
			this.referencedStatusImageColumn,
			this.referencedDirectionIconColumn});
        	this.referencedDataGridView.DataSource = this.bindingSource;
        	this.referencedDataGridView.GridColor = SystemColors.ControlLight;
        	this.referencedDataGridView.Name = "referencedDataGridView";
        	this.referencedDataGridView.ReadOnly = true;
        	rowHeadersCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
        	rowHeadersCellStyle.BackColor = SystemColors.Control;
        	rowHeadersCellStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
        	rowHeadersCellStyle.ForeColor = SystemColors.WindowText;
        	rowHeadersCellStyle.SelectionBackColor = SystemColors.Highlight;
        	rowHeadersCellStyle.SelectionForeColor = SystemColors.HighlightText;
        	rowHeadersCellStyle.WrapMode = DataGridViewTriState.True;
        	this.referencedDataGridView.RowHeadersDefaultCellStyle = rowHeadersCellStyle;
        	this.referencedDataGridView.RowTemplate.Height = 24;
        	this.referencedDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
        	this.referencedDataGridView.VirtualMode = true;
        	this.referencedDataGridView.CellMouseDoubleClick += new DataGridViewCellMouseEventHandler(this.referencedDataGridView_CellMouseDoubleClick);
        	this.referencedDataGridView.CellValueNeeded += new DataGridViewCellValueEventHandler(this.referencedDataGridView_CellValueNeeded);
        	this.referencedDataGridView.CellFormatting += new DataGridViewCellFormattingEventHandler(this.referencedDataGridView_CellFormatting);
        	this.referencedDataGridView.ColumnAdded += new DataGridViewColumnEventHandler(this.referencedDataGridView_ColumnAdded);
        	this.referencedDataGridView.DataBindingComplete += new DataGridViewBindingCompleteEventHandler(this.referencedDataGridView_DataBindingComplete);
        	this.referencedDataGridView.SelectionChanged += new System.EventHandler(this.referencedDataGridView_SelectionChanged);
        	// 
        	// referencedStatusImageColumn
        	// 
        	this.referencedStatusImageColumn.Frozen = true;
        	resources.ApplyResources(this.referencedStatusImageColumn, "referencedStatusImageColumn");
        	this.referencedStatusImageColumn.Name = "referencedStatusImageColumn";
        	this.referencedStatusImageColumn.ReadOnly = true;
        	// 
        	// referencedDirectionIconColumn
        	// 
        	this.referencedDirectionIconColumn.Frozen = true;
        	resources.ApplyResources(this.referencedDirectionIconColumn, "referencedDirectionIconColumn");
        	this.referencedDirectionIconColumn.Name = "referencedDirectionIconColumn";
        	this.referencedDirectionIconColumn.ReadOnly = true;
        	// 
        	// bindingSource
        	// 
        	this.bindingSource.AllowNew = false;
        	// 
        	// label4
        	// 
        	resources.ApplyResources(this.label4, "label4");
        	this.label4.Name = "label4";
        	// 
        	// label3
        	// 
        	resources.ApplyResources(this.label3, "label3");
        	this.label3.Name = "label3";
        	// 
        	// label2
        	// 
        	resources.ApplyResources(this.label2, "label2");
        	this.label2.Image = AssetManagement_UI_Tags4Tag.Outgoing_Regular_img;
        	this.label2.Name = "label2";
        	// 
        	// label1
        	// 
        	resources.ApplyResources(this.label1, "label1");
        	this.label1.Image = AssetManagement_UI_Tags4Tag.Incoming_Regular_img;
        	this.label1.Name = "label1";
        	// 
        	// Tags4TagForm
        	// 
        	resources.ApplyResources(this, "$this");
        	this.AutoScaleMode = AutoScaleMode.Font;
        	this.BackColor = SystemColors.Control;
        	this.Caption = "Tags";
        	this.Controls.Add(this.label4);
        	this.Controls.Add(this.label3);
        	this.Controls.Add(this.label2);
        	this.Controls.Add(this.label1);
        	this.Controls.Add(this.propertiesButton);
        	this.Controls.Add(this.showAllLabel);
        	this.Controls.Add(this.manageLinksButton);
        	this.Controls.Add(this.openInMaximoButton);
        	this.Controls.Add(this.reportButton);
        	this.Controls.Add(this.goToObjectButton);
        	this.Controls.Add(this.referencedDataGridView);
        	this.Name = "Tags4TagForm";
        	this.VisibilityCheck += new System.EventHandler<System.ComponentModel.CancelEventArgs>(this.Tags4TagForm_VisibilityCheck);
        	this.ReadOnlyChanged += new System.EventHandler(this.Tags4TagForm_ReadOnlyChanged);
        	this.DataRelease += new System.EventHandler(this.Tags4TagForm_DataRelease);
        	this.Shown += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs>(this.Tags4TagForm_Shown);
        	((System.ComponentModel.ISupportInitialize)(this.referencedDataGridView)).EndInit();
        	((System.ComponentModel.ISupportInitialize)(this.bindingSource)).EndInit();
        	this.ResumeLayout(false);
        	this.PerformLayout();
        }
	}
}
