namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
	partial class ApplicationLinkForm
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

		#region Component Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ApplicationLinkForm));
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle11 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle12 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle13 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle14 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle15 = new System.Windows.Forms.DataGridViewCellStyle();
			this.splitContainer2 = new System.Windows.Forms.SplitContainer();
			this.groupBoxOutput = new System.Windows.Forms.GroupBox();
			this.removeAllOutputDevicesButton = new System.Windows.Forms.Button();
			this.editOutputDeviceButton = new System.Windows.Forms.Button();
			this.removeOutputDeviceButton = new System.Windows.Forms.Button();
			this.newOutputDeviceButton = new System.Windows.Forms.Button();
			this.outputDevicesGridView = new System.Windows.Forms.DataGridView();
			this.Device = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.DeviceName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.removeAllOutputDriversButton = new System.Windows.Forms.Button();
			this.editOutputDriverButton = new System.Windows.Forms.Button();
			this.removeOutputDriverButton = new System.Windows.Forms.Button();
			this.newOutputDriverButton = new System.Windows.Forms.Button();
			this.outputDriversGridView = new System.Windows.Forms.DataGridView();
			this.Extension = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ProgramID = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.rwoColumnsGridView = new System.Windows.Forms.DataGridView();
			this.MaximoColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Header = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.removeAllRwoColumnsButton = new System.Windows.Forms.Button();
			this.newRwoColumnButton = new System.Windows.Forms.Button();
			this.removeRwoColumnButton = new System.Windows.Forms.Button();
			this.btnUp = new System.Windows.Forms.Button();
			this.editRwoColumnButton = new System.Windows.Forms.Button();
			this.btnDown = new System.Windows.Forms.Button();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.accountMappingsGridView = new System.Windows.Forms.DataGridView();
			this.MeridianUsername = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.MaximoUsername = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.removeAllAccountMappingsButton = new System.Windows.Forms.Button();
			this.newAccountMappingButton = new System.Windows.Forms.Button();
			this.removeAccountMappingButton = new System.Windows.Forms.Button();
			this.editAccountMappingButton = new System.Windows.Forms.Button();
			this.mainTabControl = new System.Windows.Forms.TabControl();
			this.tabGlobal = new System.Windows.Forms.TabPage();
			this.applicationVersionComboBox = new System.Windows.Forms.ComboBox();
			this.labMMSVersion = new System.Windows.Forms.Label();
			this.applicationNameComboBox = new System.Windows.Forms.ComboBox();
			this.labMMSSystem = new System.Windows.Forms.Label();
			this.tabFilters = new System.Windows.Forms.TabPage();
			this.filtersGridView = new System.Windows.Forms.DataGridView();
			this.MeridianProperty = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Argument = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Operator = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.removeAllFiltersButton = new System.Windows.Forms.Button();
			this.newFilterButton = new System.Windows.Forms.Button();
			this.editFilterButton = new System.Windows.Forms.Button();
			this.removeFilterButton = new System.Windows.Forms.Button();
			this.tabOutput = new System.Windows.Forms.TabPage();
			this.tabUpload = new System.Windows.Forms.TabPage();
			this.importDocumentTypeComboBox = new System.Windows.Forms.ComboBox();
			this.labUploadDocType = new System.Windows.Forms.Label();
			this.importPathTextBox = new System.Windows.Forms.TextBox();
			this.labattachFolder = new System.Windows.Forms.Label();
			this.importUploadHandlerTextBox = new System.Windows.Forms.TextBox();
			this.labUploadHandler = new System.Windows.Forms.Label();
			this.tabReferences = new System.Windows.Forms.TabPage();
			this.referencesListView = new System.Windows.Forms.ListView();
			this.displayNameColumnHeader = new System.Windows.Forms.ColumnHeader();
			this.nameColumnHeader = new System.Windows.Forms.ColumnHeader();
			this.labReferences = new System.Windows.Forms.Label();
			this.tabDatabase = new System.Windows.Forms.TabPage();
			this.panel1 = new System.Windows.Forms.Panel();
			this.dbPasswordTextBox = new System.Windows.Forms.TextBox();
			this.panel2 = new System.Windows.Forms.Panel();
			this.connectionDetailsPanel = new System.Windows.Forms.Panel();
			this.connectionObjectSiteSeparatorTextBox = new System.Windows.Forms.TextBox();
			this.connectionUseObjectSiteSeparatorCheckBox = new System.Windows.Forms.CheckBox();
			this.connectionObjectSiteSeparatorLabel = new System.Windows.Forms.Label();
			this.useDocumentsPropertiesCheckBox = new System.Windows.Forms.CheckBox();
			this.editOpenUrlButton = new System.Windows.Forms.Button();
			this.connectionRootUrlTextBox = new System.Windows.Forms.TextBox();
			this.labURL = new System.Windows.Forms.Label();
			this.testConnectionButton = new System.Windows.Forms.Button();
			this.labPassword = new System.Windows.Forms.Label();
			this.dbConnectionStringTextBox = new System.Windows.Forms.TextBox();
			this.labConnString = new System.Windows.Forms.Label();
			this.renameConfigurationButton = new System.Windows.Forms.Button();
			this.removeConfigurationButton = new System.Windows.Forms.Button();
			this.newConfigurationButton = new System.Windows.Forms.Button();
			this.labConfiguration = new System.Windows.Forms.Label();
			this.configurationNameComboBox = new System.Windows.Forms.ComboBox();
			this.panel3 = new System.Windows.Forms.Panel();
			this.splitContainer2.Panel1.SuspendLayout();
			this.splitContainer2.Panel2.SuspendLayout();
			this.splitContainer2.SuspendLayout();
			this.groupBoxOutput.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.outputDevicesGridView)).BeginInit();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.outputDriversGridView)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rwoColumnsGridView)).BeginInit();
			this.groupBox3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.accountMappingsGridView)).BeginInit();
			this.mainTabControl.SuspendLayout();
			this.tabGlobal.SuspendLayout();
			this.tabFilters.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.filtersGridView)).BeginInit();
			this.tabOutput.SuspendLayout();
			this.tabUpload.SuspendLayout();
			this.tabReferences.SuspendLayout();
			this.tabDatabase.SuspendLayout();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.connectionDetailsPanel.SuspendLayout();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitContainer2
			// 
			resources.ApplyResources(this.splitContainer2, "splitContainer2");
			this.splitContainer2.Name = "splitContainer2";
			// 
			// splitContainer2.Panel1
			// 
			resources.ApplyResources(this.splitContainer2.Panel1, "splitContainer2.Panel1");
			this.splitContainer2.Panel1.Controls.Add(this.groupBoxOutput);
			// 
			// splitContainer2.Panel2
			// 
			resources.ApplyResources(this.splitContainer2.Panel2, "splitContainer2.Panel2");
			this.splitContainer2.Panel2.Controls.Add(this.groupBox1);
			// 
			// groupBoxOutput
			// 
			this.groupBoxOutput.Controls.Add(this.removeAllOutputDevicesButton);
			this.groupBoxOutput.Controls.Add(this.editOutputDeviceButton);
			this.groupBoxOutput.Controls.Add(this.removeOutputDeviceButton);
			this.groupBoxOutput.Controls.Add(this.newOutputDeviceButton);
			this.groupBoxOutput.Controls.Add(this.outputDevicesGridView);
			resources.ApplyResources(this.groupBoxOutput, "groupBoxOutput");
			this.groupBoxOutput.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBoxOutput.MinimumSize = new System.Drawing.Size(574, 0);
			this.groupBoxOutput.Name = "groupBoxOutput";
			this.groupBoxOutput.TabStop = false;
			// 
			// removeAllOutputDevicesButton
			// 
			resources.ApplyResources(this.removeAllOutputDevicesButton, "removeAllOutputDevicesButton");
			this.removeAllOutputDevicesButton.Name = "removeAllOutputDevicesButton";
			this.removeAllOutputDevicesButton.Tag = "1";
			this.removeAllOutputDevicesButton.UseVisualStyleBackColor = true;
			this.removeAllOutputDevicesButton.Click += new System.EventHandler(this.removeAllOutputDevicesButton_Click);
			// 
			// editOutputDeviceButton
			// 
			resources.ApplyResources(this.editOutputDeviceButton, "editOutputDeviceButton");
			this.editOutputDeviceButton.Name = "editOutputDeviceButton";
			this.editOutputDeviceButton.Tag = "1";
			this.editOutputDeviceButton.UseVisualStyleBackColor = true;
			this.editOutputDeviceButton.Click += new System.EventHandler(this.editOutputDeviceButton_Click);
			// 
			// removeOutputDeviceButton
			// 
			resources.ApplyResources(this.removeOutputDeviceButton, "removeOutputDeviceButton");
			this.removeOutputDeviceButton.Name = "removeOutputDeviceButton";
			this.removeOutputDeviceButton.Tag = "1";
			this.removeOutputDeviceButton.UseVisualStyleBackColor = true;
			this.removeOutputDeviceButton.Click += new System.EventHandler(this.removeOutputDeviceButton_Click);
			// 
			// newOutputDeviceButton
			// 
			resources.ApplyResources(this.newOutputDeviceButton, "newOutputDeviceButton");
			this.newOutputDeviceButton.Name = "newOutputDeviceButton";
			this.newOutputDeviceButton.UseVisualStyleBackColor = true;
			this.newOutputDeviceButton.Click += new System.EventHandler(this.newOutputDeviceButton_Click);
			// 
			// outputDevicesGridView
			// 
			this.outputDevicesGridView.AllowUserToAddRows = false;
			this.outputDevicesGridView.AllowUserToDeleteRows = false;
			resources.ApplyResources(this.outputDevicesGridView, "outputDevicesGridView");
			this.outputDevicesGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.outputDevicesGridView.BackgroundColor = System.Drawing.Color.White;
			this.outputDevicesGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.outputDevicesGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.outputDevicesGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.outputDevicesGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.Device,
			this.DeviceName});
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Desktop;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.outputDevicesGridView.DefaultCellStyle = dataGridViewCellStyle2;
			this.outputDevicesGridView.GridColor = System.Drawing.SystemColors.ControlLight;
			this.outputDevicesGridView.Name = "outputDevicesGridView";
			this.outputDevicesGridView.ReadOnly = true;
			this.outputDevicesGridView.RowHeadersVisible = false;
			this.outputDevicesGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.outputDevicesGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.outputDevicesGridView_CellMouseDoubleClick);
			this.outputDevicesGridView.SelectionChanged += new System.EventHandler(this.outputDevicesGridView_SelectionChanged);
			// 
			// Device
			// 
			this.Device.DataPropertyName = "device";
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			this.Device.DefaultCellStyle = dataGridViewCellStyle3;
			resources.ApplyResources(this.Device, "Device");
			this.Device.Name = "Device";
			this.Device.ReadOnly = true;
			// 
			// DeviceName
			// 
			this.DeviceName.DataPropertyName = "name";
			dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			this.DeviceName.DefaultCellStyle = dataGridViewCellStyle4;
			resources.ApplyResources(this.DeviceName, "DeviceName");
			this.DeviceName.Name = "DeviceName";
			this.DeviceName.ReadOnly = true;
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.removeAllOutputDriversButton);
			this.groupBox1.Controls.Add(this.editOutputDriverButton);
			this.groupBox1.Controls.Add(this.removeOutputDriverButton);
			this.groupBox1.Controls.Add(this.newOutputDriverButton);
			this.groupBox1.Controls.Add(this.outputDriversGridView);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBox1.MinimumSize = new System.Drawing.Size(574, 0);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// removeAllOutputDriversButton
			// 
			resources.ApplyResources(this.removeAllOutputDriversButton, "removeAllOutputDriversButton");
			this.removeAllOutputDriversButton.Name = "removeAllOutputDriversButton";
			this.removeAllOutputDriversButton.Tag = "1";
			this.removeAllOutputDriversButton.UseVisualStyleBackColor = true;
			this.removeAllOutputDriversButton.Click += new System.EventHandler(this.removeAllOutputDriversButton_Click);
			// 
			// editOutputDriverButton
			// 
			resources.ApplyResources(this.editOutputDriverButton, "editOutputDriverButton");
			this.editOutputDriverButton.Name = "editOutputDriverButton";
			this.editOutputDriverButton.Tag = "1";
			this.editOutputDriverButton.UseVisualStyleBackColor = true;
			this.editOutputDriverButton.Click += new System.EventHandler(this.editOutputDriverButton_Click);
			// 
			// removeOutputDriverButton
			// 
			resources.ApplyResources(this.removeOutputDriverButton, "removeOutputDriverButton");
			this.removeOutputDriverButton.Name = "removeOutputDriverButton";
			this.removeOutputDriverButton.Tag = "1";
			this.removeOutputDriverButton.UseVisualStyleBackColor = true;
			this.removeOutputDriverButton.Click += new System.EventHandler(this.removeOutputDriverButton_Click);
			// 
			// newOutputDriverButton
			// 
			resources.ApplyResources(this.newOutputDriverButton, "newOutputDriverButton");
			this.newOutputDriverButton.Name = "newOutputDriverButton";
			this.newOutputDriverButton.UseVisualStyleBackColor = true;
			this.newOutputDriverButton.Click += new System.EventHandler(this.newOutputDriverButton_Click);
			// 
			// outputDriversGridView
			// 
			this.outputDriversGridView.AllowUserToAddRows = false;
			this.outputDriversGridView.AllowUserToDeleteRows = false;
			resources.ApplyResources(this.outputDriversGridView, "outputDriversGridView");
			this.outputDriversGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.outputDriversGridView.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.outputDriversGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle5;
			this.outputDriversGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.outputDriversGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.Extension,
			this.ProgramID});
			dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Desktop;
			dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.outputDriversGridView.DefaultCellStyle = dataGridViewCellStyle6;
			this.outputDriversGridView.GridColor = System.Drawing.SystemColors.ControlLight;
			this.outputDriversGridView.Name = "outputDriversGridView";
			this.outputDriversGridView.ReadOnly = true;
			this.outputDriversGridView.RowHeadersVisible = false;
			this.outputDriversGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.outputDriversGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.outputDriversGridView_CellMouseDoubleClick);
			this.outputDriversGridView.SelectionChanged += new System.EventHandler(this.outputDriversGridView_SelectionChanged);
			// 
			// Extension
			// 
			this.Extension.DataPropertyName = "fileExtensions";
			resources.ApplyResources(this.Extension, "Extension");
			this.Extension.Name = "Extension";
			this.Extension.ReadOnly = true;
			// 
			// ProgramID
			// 
			this.ProgramID.DataPropertyName = "programID";
			dataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			this.ProgramID.DefaultCellStyle = dataGridViewCellStyle7;
			resources.ApplyResources(this.ProgramID, "ProgramID");
			this.ProgramID.Name = "ProgramID";
			this.ProgramID.ReadOnly = true;
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.groupBox2);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.groupBox3);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.rwoColumnsGridView);
			this.groupBox2.Controls.Add(this.removeAllRwoColumnsButton);
			this.groupBox2.Controls.Add(this.newRwoColumnButton);
			this.groupBox2.Controls.Add(this.removeRwoColumnButton);
			this.groupBox2.Controls.Add(this.btnUp);
			this.groupBox2.Controls.Add(this.editRwoColumnButton);
			this.groupBox2.Controls.Add(this.btnDown);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.MinimumSize = new System.Drawing.Size(575, 0);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// rwoColumnsGridView
			// 
			this.rwoColumnsGridView.AllowUserToAddRows = false;
			this.rwoColumnsGridView.AllowUserToDeleteRows = false;
			resources.ApplyResources(this.rwoColumnsGridView, "rwoColumnsGridView");
			this.rwoColumnsGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.rwoColumnsGridView.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.rwoColumnsGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle8;
			this.rwoColumnsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.rwoColumnsGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.MaximoColumn,
			this.Header});
			dataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Desktop;
			dataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.rwoColumnsGridView.DefaultCellStyle = dataGridViewCellStyle9;
			this.rwoColumnsGridView.GridColor = System.Drawing.SystemColors.ControlLight;
			this.rwoColumnsGridView.MinimumSize = new System.Drawing.Size(467, 0);
			this.rwoColumnsGridView.Name = "rwoColumnsGridView";
			this.rwoColumnsGridView.ReadOnly = true;
			this.rwoColumnsGridView.RowHeadersVisible = false;
			this.rwoColumnsGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.rwoColumnsGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.rwoColumnsGridView_CellMouseDoubleClick);
			this.rwoColumnsGridView.SelectionChanged += new System.EventHandler(this.rwoColumnsGridView_SelectionChanged);
			// 
			// MaximoColumn
			// 
			this.MaximoColumn.DataPropertyName = "name";
			resources.ApplyResources(this.MaximoColumn, "MaximoColumn");
			this.MaximoColumn.Name = "MaximoColumn";
			this.MaximoColumn.ReadOnly = true;
			// 
			// Header
			// 
			this.Header.DataPropertyName = "header";
			resources.ApplyResources(this.Header, "Header");
			this.Header.Name = "Header";
			this.Header.ReadOnly = true;
			// 
			// removeAllRwoColumnsButton
			// 
			resources.ApplyResources(this.removeAllRwoColumnsButton, "removeAllRwoColumnsButton");
			this.removeAllRwoColumnsButton.Name = "removeAllRwoColumnsButton";
			this.removeAllRwoColumnsButton.Tag = "1";
			this.removeAllRwoColumnsButton.UseVisualStyleBackColor = true;
			this.removeAllRwoColumnsButton.Click += new System.EventHandler(this.removeAllRwoColumnsButton_Click);
			// 
			// newRwoColumnButton
			// 
			resources.ApplyResources(this.newRwoColumnButton, "newRwoColumnButton");
			this.newRwoColumnButton.Name = "newRwoColumnButton";
			this.newRwoColumnButton.UseVisualStyleBackColor = true;
			this.newRwoColumnButton.Click += new System.EventHandler(this.newRwoColumnButton_Click);
			// 
			// removeRwoColumnButton
			// 
			resources.ApplyResources(this.removeRwoColumnButton, "removeRwoColumnButton");
			this.removeRwoColumnButton.Name = "removeRwoColumnButton";
			this.removeRwoColumnButton.Tag = "1";
			this.removeRwoColumnButton.UseVisualStyleBackColor = true;
			this.removeRwoColumnButton.Click += new System.EventHandler(this.removeRwoColumnButton_Click);
			// 
			// btnUp
			// 
			resources.ApplyResources(this.btnUp, "btnUp");
			this.btnUp.Name = "btnUp";
			this.btnUp.Tag = "1";
			this.btnUp.UseVisualStyleBackColor = true;
			this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
			// 
			// editRwoColumnButton
			// 
			resources.ApplyResources(this.editRwoColumnButton, "editRwoColumnButton");
			this.editRwoColumnButton.Name = "editRwoColumnButton";
			this.editRwoColumnButton.Tag = "1";
			this.editRwoColumnButton.UseVisualStyleBackColor = true;
			this.editRwoColumnButton.Click += new System.EventHandler(this.editRwoColumnButton_Click);
			// 
			// btnDown
			// 
			resources.ApplyResources(this.btnDown, "btnDown");
			this.btnDown.Name = "btnDown";
			this.btnDown.Tag = "1";
			this.btnDown.UseVisualStyleBackColor = true;
			this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.accountMappingsGridView);
			this.groupBox3.Controls.Add(this.removeAllAccountMappingsButton);
			this.groupBox3.Controls.Add(this.newAccountMappingButton);
			this.groupBox3.Controls.Add(this.removeAccountMappingButton);
			this.groupBox3.Controls.Add(this.editAccountMappingButton);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.MinimumSize = new System.Drawing.Size(575, 0);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// accountMappingsGridView
			// 
			this.accountMappingsGridView.AllowUserToAddRows = false;
			this.accountMappingsGridView.AllowUserToDeleteRows = false;
			resources.ApplyResources(this.accountMappingsGridView, "accountMappingsGridView");
			this.accountMappingsGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.accountMappingsGridView.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.accountMappingsGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle10;
			this.accountMappingsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.accountMappingsGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.MeridianUsername,
			this.MaximoUsername});
			dataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Desktop;
			dataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.accountMappingsGridView.DefaultCellStyle = dataGridViewCellStyle11;
			this.accountMappingsGridView.GridColor = System.Drawing.SystemColors.ControlLight;
			this.accountMappingsGridView.MinimumSize = new System.Drawing.Size(467, 0);
			this.accountMappingsGridView.Name = "accountMappingsGridView";
			this.accountMappingsGridView.ReadOnly = true;
			this.accountMappingsGridView.RowHeadersVisible = false;
			this.accountMappingsGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.accountMappingsGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.accountMappingsGridView_CellMouseDoubleClick);
			this.accountMappingsGridView.SelectionChanged += new System.EventHandler(this.accountMappingsGridView_SelectionChanged);
			// 
			// MeridianUsername
			// 
			this.MeridianUsername.DataPropertyName = "meridianUser";
			resources.ApplyResources(this.MeridianUsername, "MeridianUsername");
			this.MeridianUsername.Name = "MeridianUsername";
			this.MeridianUsername.ReadOnly = true;
			// 
			// MaximoUsername
			// 
			this.MaximoUsername.DataPropertyName = "user";
			resources.ApplyResources(this.MaximoUsername, "MaximoUsername");
			this.MaximoUsername.Name = "MaximoUsername";
			this.MaximoUsername.ReadOnly = true;
			// 
			// removeAllAccountMappingsButton
			// 
			resources.ApplyResources(this.removeAllAccountMappingsButton, "removeAllAccountMappingsButton");
			this.removeAllAccountMappingsButton.Name = "removeAllAccountMappingsButton";
			this.removeAllAccountMappingsButton.Tag = "1";
			this.removeAllAccountMappingsButton.UseVisualStyleBackColor = true;
			this.removeAllAccountMappingsButton.Click += new System.EventHandler(this.removeAllAccountMappingsButton_Click);
			// 
			// newAccountMappingButton
			// 
			resources.ApplyResources(this.newAccountMappingButton, "newAccountMappingButton");
			this.newAccountMappingButton.Name = "newAccountMappingButton";
			this.newAccountMappingButton.UseVisualStyleBackColor = true;
			this.newAccountMappingButton.Click += new System.EventHandler(this.newAccountMappingButton_Click);
			// 
			// removeAccountMappingButton
			// 
			resources.ApplyResources(this.removeAccountMappingButton, "removeAccountMappingButton");
			this.removeAccountMappingButton.Name = "removeAccountMappingButton";
			this.removeAccountMappingButton.Tag = "1";
			this.removeAccountMappingButton.UseVisualStyleBackColor = true;
			this.removeAccountMappingButton.Click += new System.EventHandler(this.removeAccountMappingButton_Click);
			// 
			// editAccountMappingButton
			// 
			resources.ApplyResources(this.editAccountMappingButton, "editAccountMappingButton");
			this.editAccountMappingButton.Name = "editAccountMappingButton";
			this.editAccountMappingButton.Tag = "1";
			this.editAccountMappingButton.UseVisualStyleBackColor = true;
			this.editAccountMappingButton.Click += new System.EventHandler(this.editAccountMappingButton_Click);
			// 
			// mainTabControl
			// 
			this.mainTabControl.Controls.Add(this.tabGlobal);
			this.mainTabControl.Controls.Add(this.tabFilters);
			this.mainTabControl.Controls.Add(this.tabOutput);
			this.mainTabControl.Controls.Add(this.tabUpload);
			this.mainTabControl.Controls.Add(this.tabReferences);
			this.mainTabControl.Controls.Add(this.tabDatabase);
			resources.ApplyResources(this.mainTabControl, "mainTabControl");
			this.mainTabControl.MinimumSize = new System.Drawing.Size(0, 452);
			this.mainTabControl.Name = "mainTabControl";
			this.mainTabControl.SelectedIndex = 0;
			this.mainTabControl.Tag = "1";
			// 
			// tabGlobal
			// 
			resources.ApplyResources(this.tabGlobal, "tabGlobal");
			this.tabGlobal.Controls.Add(this.applicationVersionComboBox);
			this.tabGlobal.Controls.Add(this.labMMSVersion);
			this.tabGlobal.Controls.Add(this.applicationNameComboBox);
			this.tabGlobal.Controls.Add(this.labMMSSystem);
			this.tabGlobal.Name = "tabGlobal";
			this.tabGlobal.UseVisualStyleBackColor = true;
			// 
			// applicationVersionComboBox
			// 
			this.applicationVersionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.applicationVersionComboBox, "applicationVersionComboBox");
			this.applicationVersionComboBox.FormattingEnabled = true;
			this.applicationVersionComboBox.Items.AddRange(new object[] {
			resources.GetString("applicationVersionComboBox.Items"),
			resources.GetString("applicationVersionComboBox.Items1"),
			resources.GetString("applicationVersionComboBox.Items2"),
			resources.GetString("applicationVersionComboBox.Items3")});
			this.applicationVersionComboBox.Name = "applicationVersionComboBox";
			// 
			// labMMSVersion
			// 
			resources.ApplyResources(this.labMMSVersion, "labMMSVersion");
			this.labMMSVersion.Name = "labMMSVersion";
			// 
			// applicationNameComboBox
			// 
			this.applicationNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			resources.ApplyResources(this.applicationNameComboBox, "applicationNameComboBox");
			this.applicationNameComboBox.FormattingEnabled = true;
			this.applicationNameComboBox.Name = "applicationNameComboBox";
			// 
			// labMMSSystem
			// 
			resources.ApplyResources(this.labMMSSystem, "labMMSSystem");
			this.labMMSSystem.Name = "labMMSSystem";
			// 
			// tabFilters
			// 
			resources.ApplyResources(this.tabFilters, "tabFilters");
			this.tabFilters.Controls.Add(this.filtersGridView);
			this.tabFilters.Controls.Add(this.removeAllFiltersButton);
			this.tabFilters.Controls.Add(this.newFilterButton);
			this.tabFilters.Controls.Add(this.editFilterButton);
			this.tabFilters.Controls.Add(this.removeFilterButton);
			this.tabFilters.Name = "tabFilters";
			this.tabFilters.UseVisualStyleBackColor = true;
			// 
			// filtersGridView
			// 
			this.filtersGridView.AllowUserToAddRows = false;
			this.filtersGridView.AllowUserToDeleteRows = false;
			resources.ApplyResources(this.filtersGridView, "filtersGridView");
			this.filtersGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
			this.filtersGridView.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle12.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.filtersGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle12;
			this.filtersGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.filtersGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.MeridianProperty,
			this.Argument,
			this.Operator});
			dataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle13.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			dataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Desktop;
			dataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.filtersGridView.DefaultCellStyle = dataGridViewCellStyle13;
			this.filtersGridView.GridColor = System.Drawing.SystemColors.ControlLight;
			this.filtersGridView.MinimumSize = new System.Drawing.Size(468, 0);
			this.filtersGridView.Name = "filtersGridView";
			this.filtersGridView.ReadOnly = true;
			this.filtersGridView.RowHeadersVisible = false;
			this.filtersGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.filtersGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.filtersGridView_CellMouseDoubleClick);
			this.filtersGridView.SelectionChanged += new System.EventHandler(this.filtersGridView_SelectionChanged);
			// 
			// MeridianProperty
			// 
			this.MeridianProperty.DataPropertyName = "meridianProperty";
			resources.ApplyResources(this.MeridianProperty, "MeridianProperty");
			this.MeridianProperty.Name = "MeridianProperty";
			this.MeridianProperty.ReadOnly = true;
			// 
			// Argument
			// 
			this.Argument.DataPropertyName = "argument";
			dataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			this.Argument.DefaultCellStyle = dataGridViewCellStyle14;
			resources.ApplyResources(this.Argument, "Argument");
			this.Argument.Name = "Argument";
			this.Argument.ReadOnly = true;
			// 
			// Operator
			// 
			this.Operator.DataPropertyName = "criteria";
			dataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			this.Operator.DefaultCellStyle = dataGridViewCellStyle15;
			resources.ApplyResources(this.Operator, "Operator");
			this.Operator.Name = "Operator";
			this.Operator.ReadOnly = true;
			// 
			// removeAllFiltersButton
			// 
			resources.ApplyResources(this.removeAllFiltersButton, "removeAllFiltersButton");
			this.removeAllFiltersButton.Name = "removeAllFiltersButton";
			this.removeAllFiltersButton.Tag = "1";
			this.removeAllFiltersButton.UseVisualStyleBackColor = true;
			this.removeAllFiltersButton.Click += new System.EventHandler(this.removeAllFiltersButton_Click);
			// 
			// newFilterButton
			// 
			resources.ApplyResources(this.newFilterButton, "newFilterButton");
			this.newFilterButton.Name = "newFilterButton";
			this.newFilterButton.UseVisualStyleBackColor = true;
			this.newFilterButton.Click += new System.EventHandler(this.newFilterButton_Click);
			// 
			// editFilterButton
			// 
			resources.ApplyResources(this.editFilterButton, "editFilterButton");
			this.editFilterButton.Name = "editFilterButton";
			this.editFilterButton.Tag = "1";
			this.editFilterButton.UseVisualStyleBackColor = true;
			this.editFilterButton.Click += new System.EventHandler(this.editFilterButton_Click);
			// 
			// removeFilterButton
			// 
			resources.ApplyResources(this.removeFilterButton, "removeFilterButton");
			this.removeFilterButton.Name = "removeFilterButton";
			this.removeFilterButton.Tag = "1";
			this.removeFilterButton.UseVisualStyleBackColor = true;
			this.removeFilterButton.Click += new System.EventHandler(this.removeFilterButton_Click);
			// 
			// tabOutput
			// 
			this.tabOutput.Controls.Add(this.splitContainer2);
			resources.ApplyResources(this.tabOutput, "tabOutput");
			this.tabOutput.Name = "tabOutput";
			this.tabOutput.UseVisualStyleBackColor = true;
			// 
			// tabUpload
			// 
			resources.ApplyResources(this.tabUpload, "tabUpload");
			this.tabUpload.Controls.Add(this.importDocumentTypeComboBox);
			this.tabUpload.Controls.Add(this.labUploadDocType);
			this.tabUpload.Controls.Add(this.importPathTextBox);
			this.tabUpload.Controls.Add(this.labattachFolder);
			this.tabUpload.Controls.Add(this.importUploadHandlerTextBox);
			this.tabUpload.Controls.Add(this.labUploadHandler);
			this.tabUpload.Name = "tabUpload";
			this.tabUpload.UseVisualStyleBackColor = true;
			// 
			// importDocumentTypeComboBox
			// 
			resources.ApplyResources(this.importDocumentTypeComboBox, "importDocumentTypeComboBox");
			this.importDocumentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.importDocumentTypeComboBox.FormattingEnabled = true;
			this.importDocumentTypeComboBox.MinimumSize = new System.Drawing.Size(300, 0);
			this.importDocumentTypeComboBox.Name = "importDocumentTypeComboBox";
			// 
			// labUploadDocType
			// 
			resources.ApplyResources(this.labUploadDocType, "labUploadDocType");
			this.labUploadDocType.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labUploadDocType.Name = "labUploadDocType";
			// 
			// importPathTextBox
			// 
			this.importPathTextBox.AcceptsReturn = true;
			resources.ApplyResources(this.importPathTextBox, "importPathTextBox");
			this.importPathTextBox.MinimumSize = new System.Drawing.Size(300, 4);
			this.importPathTextBox.Name = "importPathTextBox";
			// 
			// labattachFolder
			// 
			resources.ApplyResources(this.labattachFolder, "labattachFolder");
			this.labattachFolder.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labattachFolder.Name = "labattachFolder";
			// 
			// importUploadHandlerTextBox
			// 
			resources.ApplyResources(this.importUploadHandlerTextBox, "importUploadHandlerTextBox");
			this.importUploadHandlerTextBox.MinimumSize = new System.Drawing.Size(300, 4);
			this.importUploadHandlerTextBox.Name = "importUploadHandlerTextBox";
			// 
			// labUploadHandler
			// 
			resources.ApplyResources(this.labUploadHandler, "labUploadHandler");
			this.labUploadHandler.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labUploadHandler.Name = "labUploadHandler";
			// 
			// tabReferences
			// 
			resources.ApplyResources(this.tabReferences, "tabReferences");
			this.tabReferences.Controls.Add(this.referencesListView);
			this.tabReferences.Controls.Add(this.labReferences);
			this.tabReferences.Name = "tabReferences";
			this.tabReferences.UseVisualStyleBackColor = true;
			// 
			// referencesListView
			// 
			resources.ApplyResources(this.referencesListView, "referencesListView");
			this.referencesListView.CheckBoxes = true;
			this.referencesListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.displayNameColumnHeader,
			this.nameColumnHeader});
			this.referencesListView.FullRowSelect = true;
			this.referencesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
			this.referencesListView.Name = "referencesListView";
			this.referencesListView.UseCompatibleStateImageBehavior = false;
			this.referencesListView.View = System.Windows.Forms.View.Details;
			// 
			// displayNameColumnHeader
			// 
			this.displayNameColumnHeader.Tag = "id";
			resources.ApplyResources(this.displayNameColumnHeader, "displayNameColumnHeader");
			// 
			// nameColumnHeader
			// 
			this.nameColumnHeader.Tag = "description";
			resources.ApplyResources(this.nameColumnHeader, "nameColumnHeader");
			// 
			// labReferences
			// 
			resources.ApplyResources(this.labReferences, "labReferences");
			this.labReferences.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labReferences.Name = "labReferences";
			// 
			// tabDatabase
			// 
			this.tabDatabase.Controls.Add(this.splitContainer1);
			this.tabDatabase.Controls.Add(this.panel1);
			resources.ApplyResources(this.tabDatabase, "tabDatabase");
			this.tabDatabase.Name = "tabDatabase";
			this.tabDatabase.UseVisualStyleBackColor = true;
			// 
			// panel1
			// 
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Controls.Add(this.dbPasswordTextBox);
			this.panel1.Controls.Add(this.panel2);
			this.panel1.Controls.Add(this.editOpenUrlButton);
			this.panel1.Controls.Add(this.connectionRootUrlTextBox);
			this.panel1.Controls.Add(this.labURL);
			this.panel1.Controls.Add(this.testConnectionButton);
			this.panel1.Controls.Add(this.labPassword);
			this.panel1.Controls.Add(this.dbConnectionStringTextBox);
			this.panel1.Controls.Add(this.labConnString);
			this.panel1.MinimumSize = new System.Drawing.Size(574, 0);
			this.panel1.Name = "panel1";
			// 
			// dbPasswordTextBox
			// 
			resources.ApplyResources(this.dbPasswordTextBox, "dbPasswordTextBox");
			this.dbPasswordTextBox.Name = "dbPasswordTextBox";
			this.dbPasswordTextBox.UseSystemPasswordChar = true;
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.connectionDetailsPanel);
			this.panel2.Controls.Add(this.useDocumentsPropertiesCheckBox);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// connectionDetailsPanel
			// 
			this.connectionDetailsPanel.Controls.Add(this.connectionObjectSiteSeparatorTextBox);
			this.connectionDetailsPanel.Controls.Add(this.connectionUseObjectSiteSeparatorCheckBox);
			this.connectionDetailsPanel.Controls.Add(this.connectionObjectSiteSeparatorLabel);
			resources.ApplyResources(this.connectionDetailsPanel, "connectionDetailsPanel");
			this.connectionDetailsPanel.Name = "connectionDetailsPanel";
			// 
			// connectionObjectSiteSeparatorTextBox
			// 
			resources.ApplyResources(this.connectionObjectSiteSeparatorTextBox, "connectionObjectSiteSeparatorTextBox");
			this.connectionObjectSiteSeparatorTextBox.Name = "connectionObjectSiteSeparatorTextBox";
			// 
			// connectionUseObjectSiteSeparatorCheckBox
			// 
			resources.ApplyResources(this.connectionUseObjectSiteSeparatorCheckBox, "connectionUseObjectSiteSeparatorCheckBox");
			this.connectionUseObjectSiteSeparatorCheckBox.Name = "connectionUseObjectSiteSeparatorCheckBox";
			this.connectionUseObjectSiteSeparatorCheckBox.UseVisualStyleBackColor = true;
			this.connectionUseObjectSiteSeparatorCheckBox.CheckedChanged += new System.EventHandler(this.connectionUseObjectSiteSeparatorCheckBox_CheckedChanged);
			// 
			// connectionObjectSiteSeparatorLabel
			// 
			resources.ApplyResources(this.connectionObjectSiteSeparatorLabel, "connectionObjectSiteSeparatorLabel");
			this.connectionObjectSiteSeparatorLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.connectionObjectSiteSeparatorLabel.Name = "connectionObjectSiteSeparatorLabel";
			// 
			// useDocumentsPropertiesCheckBox
			// 
			resources.ApplyResources(this.useDocumentsPropertiesCheckBox, "useDocumentsPropertiesCheckBox");
			this.useDocumentsPropertiesCheckBox.Name = "useDocumentsPropertiesCheckBox";
			this.useDocumentsPropertiesCheckBox.UseVisualStyleBackColor = true;
			this.useDocumentsPropertiesCheckBox.CheckedChanged += new System.EventHandler(this.useDocumentsPropertiesCheckBox_CheckedChanged);
			// 
			// editOpenUrlButton
			// 
			resources.ApplyResources(this.editOpenUrlButton, "editOpenUrlButton");
			this.editOpenUrlButton.Name = "editOpenUrlButton";
			this.editOpenUrlButton.UseVisualStyleBackColor = true;
			this.editOpenUrlButton.Click += new System.EventHandler(this.editOpenUrlButton_Click);
			// 
			// connectionRootUrlTextBox
			// 
			resources.ApplyResources(this.connectionRootUrlTextBox, "connectionRootUrlTextBox");
			this.connectionRootUrlTextBox.Name = "connectionRootUrlTextBox";
			this.connectionRootUrlTextBox.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.connectionRootUrlTextBox_MouseDoubleClick);
			// 
			// labURL
			// 
			resources.ApplyResources(this.labURL, "labURL");
			this.labURL.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labURL.Name = "labURL";
			// 
			// testConnectionButton
			// 
			resources.ApplyResources(this.testConnectionButton, "testConnectionButton");
			this.testConnectionButton.Name = "testConnectionButton";
			this.testConnectionButton.UseVisualStyleBackColor = true;
			this.testConnectionButton.Click += new System.EventHandler(this.testConnectionButton_Click);
			// 
			// labPassword
			// 
			resources.ApplyResources(this.labPassword, "labPassword");
			this.labPassword.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labPassword.Name = "labPassword";
			// 
			// dbConnectionStringTextBox
			// 
			resources.ApplyResources(this.dbConnectionStringTextBox, "dbConnectionStringTextBox");
			this.dbConnectionStringTextBox.Name = "dbConnectionStringTextBox";
			// 
			// labConnString
			// 
			resources.ApplyResources(this.labConnString, "labConnString");
			this.labConnString.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labConnString.Name = "labConnString";
			// 
			// renameConfigurationButton
			// 
			resources.ApplyResources(this.renameConfigurationButton, "renameConfigurationButton");
			this.renameConfigurationButton.Name = "renameConfigurationButton";
			this.renameConfigurationButton.UseVisualStyleBackColor = true;
			this.renameConfigurationButton.Click += new System.EventHandler(this.renameConfigurationButton_Click);
			// 
			// removeConfigurationButton
			// 
			resources.ApplyResources(this.removeConfigurationButton, "removeConfigurationButton");
			this.removeConfigurationButton.Name = "removeConfigurationButton";
			this.removeConfigurationButton.UseVisualStyleBackColor = true;
			this.removeConfigurationButton.Click += new System.EventHandler(this.removeConfigurationButton_Click);
			// 
			// newConfigurationButton
			// 
			resources.ApplyResources(this.newConfigurationButton, "newConfigurationButton");
			this.newConfigurationButton.Name = "newConfigurationButton";
			this.newConfigurationButton.UseVisualStyleBackColor = true;
			this.newConfigurationButton.Click += new System.EventHandler(this.newConfigurationButton_Click);
			// 
			// labConfiguration
			// 
			resources.ApplyResources(this.labConfiguration, "labConfiguration");
			this.labConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.labConfiguration.Name = "labConfiguration";
			// 
			// configurationNameComboBox
			// 
			resources.ApplyResources(this.configurationNameComboBox, "configurationNameComboBox");
			this.configurationNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.configurationNameComboBox.FormattingEnabled = true;
			this.configurationNameComboBox.MinimumSize = new System.Drawing.Size(150, 0);
			this.configurationNameComboBox.Name = "configurationNameComboBox";
			this.configurationNameComboBox.SelectedIndexChanged += new System.EventHandler(this.configurationNameComboBox_SelectedValueChanged);
			// 
			// panel3
			// 
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Controls.Add(this.renameConfigurationButton);
			this.panel3.Controls.Add(this.removeConfigurationButton);
			this.panel3.Controls.Add(this.newConfigurationButton);
			this.panel3.Controls.Add(this.labConfiguration);
			this.panel3.Controls.Add(this.configurationNameComboBox);
			this.panel3.Name = "panel3";
			// 
			// ApplicationLinkForm
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.Caption = "AMM Configurations";
			this.Controls.Add(this.mainTabControl);
			this.Controls.Add(this.panel3);
			this.Name = "ApplicationLinkForm";
			this.ReadOnlyChanged += new System.EventHandler(this.ApplicationLinkForm_ReadOnlyChanged);
			this.DataValidating += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageDataValidateEventArgs>(this.ApplicationLinkForm_DataValidating);
			this.DataValidated += new System.EventHandler(this.ApplicationLinkForm_DataValidated);
			this.DataInitialize += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs>(this.ApplicationLinkForm_DataInitialize);
			this.DataRelease += new System.EventHandler(this.ApplicationLinkForm_DataRelease);
			this.Shown += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs>(this.ApplicationLinkForm_Shown);
			this.splitContainer2.Panel1.ResumeLayout(false);
			this.splitContainer2.Panel2.ResumeLayout(false);
			this.splitContainer2.ResumeLayout(false);
			this.groupBoxOutput.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.outputDevicesGridView)).EndInit();
			this.groupBox1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.outputDriversGridView)).EndInit();
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.ResumeLayout(false);
			this.groupBox2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.rwoColumnsGridView)).EndInit();
			this.groupBox3.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.accountMappingsGridView)).EndInit();
			this.mainTabControl.ResumeLayout(false);
			this.tabGlobal.ResumeLayout(false);
			this.tabGlobal.PerformLayout();
			this.tabFilters.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.filtersGridView)).EndInit();
			this.tabOutput.ResumeLayout(false);
			this.tabUpload.ResumeLayout(false);
			this.tabUpload.PerformLayout();
			this.tabReferences.ResumeLayout(false);
			this.tabReferences.PerformLayout();
			this.tabDatabase.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.connectionDetailsPanel.ResumeLayout(false);
			this.connectionDetailsPanel.PerformLayout();
			this.panel3.ResumeLayout(false);
			this.panel3.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.Button renameConfigurationButton;
		private System.Windows.Forms.Button removeConfigurationButton;
		private System.Windows.Forms.Button newConfigurationButton;
		private System.Windows.Forms.Label labConfiguration;
		private System.Windows.Forms.ComboBox configurationNameComboBox;
		private System.Windows.Forms.TabControl mainTabControl;
		private System.Windows.Forms.TabPage tabGlobal;
		private System.Windows.Forms.TabPage tabFilters;
		private System.Windows.Forms.TabPage tabOutput;
		private System.Windows.Forms.TabPage tabUpload;
		private System.Windows.Forms.TabPage tabReferences;
		private System.Windows.Forms.TabPage tabDatabase;
		private System.Windows.Forms.GroupBox groupBoxOutput;
		private System.Windows.Forms.DataGridView outputDevicesGridView;
		private System.Windows.Forms.Button editOutputDeviceButton;
		private System.Windows.Forms.Button removeOutputDeviceButton;
		private System.Windows.Forms.Button newOutputDeviceButton;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button editOutputDriverButton;
		private System.Windows.Forms.Button removeOutputDriverButton;
		private System.Windows.Forms.Button newOutputDriverButton;
		private System.Windows.Forms.DataGridView outputDriversGridView;
		private System.Windows.Forms.DataGridViewTextBoxColumn Extension;
		private System.Windows.Forms.DataGridViewTextBoxColumn ProgramID;
		private System.Windows.Forms.DataGridViewTextBoxColumn Device;
		private System.Windows.Forms.DataGridViewTextBoxColumn DeviceName;
		private System.Windows.Forms.Button removeAllOutputDriversButton;
		private System.Windows.Forms.Button removeAllOutputDevicesButton;
		private System.Windows.Forms.ComboBox applicationVersionComboBox;
		private System.Windows.Forms.Label labMMSVersion;
		private System.Windows.Forms.ComboBox applicationNameComboBox;
		private System.Windows.Forms.Label labMMSSystem;
		private System.Windows.Forms.Button removeAllFiltersButton;
		private System.Windows.Forms.DataGridView filtersGridView;
		private System.Windows.Forms.DataGridViewTextBoxColumn MeridianProperty;
		private System.Windows.Forms.DataGridViewTextBoxColumn Argument;
		private System.Windows.Forms.DataGridViewTextBoxColumn Operator;
		private System.Windows.Forms.Button editFilterButton;
		private System.Windows.Forms.Button removeFilterButton;
		private System.Windows.Forms.Button newFilterButton;
		private System.Windows.Forms.ComboBox importDocumentTypeComboBox;
		private System.Windows.Forms.Label labUploadDocType;
		private System.Windows.Forms.TextBox importPathTextBox;
		private System.Windows.Forms.Label labattachFolder;
		private System.Windows.Forms.TextBox importUploadHandlerTextBox;
		private System.Windows.Forms.Label labUploadHandler;
		private System.Windows.Forms.ListView referencesListView;
		private System.Windows.Forms.ColumnHeader displayNameColumnHeader;
		private System.Windows.Forms.ColumnHeader nameColumnHeader;
		private System.Windows.Forms.Label labReferences;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel connectionDetailsPanel;
		private System.Windows.Forms.TextBox connectionObjectSiteSeparatorTextBox;
		private System.Windows.Forms.Label connectionObjectSiteSeparatorLabel;
		private System.Windows.Forms.CheckBox connectionUseObjectSiteSeparatorCheckBox;
		private System.Windows.Forms.CheckBox useDocumentsPropertiesCheckBox;
		private System.Windows.Forms.Button editOpenUrlButton;
		private System.Windows.Forms.TextBox connectionRootUrlTextBox;
		private System.Windows.Forms.Label labURL;
		private System.Windows.Forms.Button testConnectionButton;
		private System.Windows.Forms.Label labPassword;
		private System.Windows.Forms.TextBox dbConnectionStringTextBox;
		private System.Windows.Forms.Label labConnString;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.Button removeAllRwoColumnsButton;
		private System.Windows.Forms.Button removeRwoColumnButton;
		private System.Windows.Forms.Button editRwoColumnButton;
		private System.Windows.Forms.Button btnDown;
		private System.Windows.Forms.Button btnUp;
		private System.Windows.Forms.Button newRwoColumnButton;
		private System.Windows.Forms.DataGridView rwoColumnsGridView;
		private System.Windows.Forms.DataGridViewTextBoxColumn MaximoColumn;
		private System.Windows.Forms.DataGridViewTextBoxColumn Header;
		private System.Windows.Forms.Button removeAllAccountMappingsButton;
		private System.Windows.Forms.Button removeAccountMappingButton;
		private System.Windows.Forms.Button editAccountMappingButton;
		private System.Windows.Forms.Button newAccountMappingButton;
		private System.Windows.Forms.DataGridView accountMappingsGridView;
		private System.Windows.Forms.DataGridViewTextBoxColumn MeridianUsername;
		private System.Windows.Forms.DataGridViewTextBoxColumn MaximoUsername;
		private System.Windows.Forms.SplitContainer splitContainer2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.TextBox dbPasswordTextBox;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.GroupBox groupBox3;
	}
}
