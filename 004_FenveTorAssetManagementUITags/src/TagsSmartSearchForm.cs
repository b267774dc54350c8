/*
 * A modal Windows Forms dialog searches tags by number, description and type, shows the matches in
 * a read-only grid with per-column auto-filters, and can jump to one selected match. The
 * constructor binds the grid to the presenter's SearchResultPresenter.Data table and fills the
 * type list. The Find and Next buttons copy the inputs into the presenter, then refresh or fetch
 * further rows while list-change notifications are paused. Window position, size and column widths
 * are restored, clamped to the screen, at construction. Those values and the chosen type are
 * written back to application settings when the form closes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using FenveTor.AssetManagement.UICommon;
using FenveTor.AssetManagement.UI.Tags.Properties;
using FenveTor.InnoCielo.Meridian.Extensions;
using log4net;

namespace FenveTor.AssetManagement.UI.Tags {
	/// <summary>
    ///     标签智能搜索的窗体。
    /// </summary>
    public class TagsSmartSearchForm : Form {
        #region Static And Constant Fields
        /// <summary>
        /// 当前<c>SmartSearchForm</c>类的Logger。
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(TagsSmartSearchForm));
        #endregion

        /// <summary>
        /// Holds the search criteria and the result presenter whose Data table the grid shows; the
        /// constructor rejects null.
        /// </summary>
        private readonly ITagsSmartSearchFormPresenter formPresenter;

        /// <summary>
        /// Passed to Utilities.GoToSelectedObject when the user jumps to a found object.
        /// </summary>
        private readonly IBCExtensionHost host;

        #region Instance Fields
        private IContainer components;

        private DataGridView foundDataGridView;

        private GroupBox groupBox1;

        private Button findButton;

        private Label lbIndication;

        private System.Windows.Forms.Label descriptionSearchScopeLabel;

        private System.Windows.Forms.Label lbName;

        private ComboBox objectTypeComboBox;

        private TextBox descriptionTextBox;

        private TextBox objectNumberTextBox;

        private Button closeButton;

        private Button goToObjectButton;

        private BindingSource foundBindingSource;

        private LinkLabel showAllFoundLabel;

        private SplitContainer splitContainer1;

        private SplitContainer splitContainer2;

        private System.Windows.Forms.Label globalSearchScopeLabel;

        /// <summary>
        /// Keeps column widths as one string: it is filled from settings in RestoreSettings,
        /// updated on every width change, and written back to settings in SaveSettings.
        /// </summary>
        private readonly DataGridViewColumnWidthMaintainer foundColumnWidthMaintainer =
            new DataGridViewColumnWidthMaintainer();

        private Button nextButton;
        #endregion

        #region Instance Constructors
        /// <summary>
        ///     初始化<see cref="TagsSmartSearchForm" />类的新实例。
        /// </summary>
        /// <param name="formPresenter"><see cref="TagsSmartSearchFormPresenter" />类的对象。SmartSearch窗体的表示器。</param>
        /// <param name="host"><c>IBCExtensionHost</c>接口的对象。扩展宿主。</param>
		public TagsSmartSearchForm( ITagsSmartSearchFormPresenter formPresenter, IBCExtensionHost host) {
            if (formPresenter == null) {
                throw new ArgumentNullException("formPresenter");
            }

            if (host == null) {
                throw new ArgumentNullException("host");
            }

            InitializeComponent();

            this.formPresenter = formPresenter;
            this.host = host;

            // 绑定键值序列
            this.foundDataGridView.AutoGenerateColumns = true;
            // The designer set AutoGenerateColumns to false, so it is turned on before the source
            // is assigned; the grid then builds columns from the table, and
            // foundDataGridView_ColumnAdded captions each one. Later refreshes and fetches fill
            // this same table.
            this.foundBindingSource.DataSource = this.formPresenter.SearchResultPresenter.Data;

            //对象类型以下拉框的形式选择
            this.objectTypeComboBox.DataSource = this.formPresenter.GetObjectIndicationPropertyValues();

            // Nothing has been fetched yet, so Next follows AllFetched and Go To stays disabled
            // until exactly one row is selected.
            this.TuneButtons();

            // Runs after binding, so the saved widths are applied to the grid's current column
            // collection.
            this.RestoreSettings();
        }
        #endregion

        #region Event Handling Methods
        /// <summary>
        /// Saving in FormClosing stores settings however the dialog ends, including through Close,
        /// Go To and Escape.
        /// </summary>
        private void SmartSearchForm_FormClosing(object sender, FormClosingEventArgs e) {
			SaveSettings();
        }
        #endregion

        #region Instance Methods
        /// <summary>
        /// 保存窗体与表的相关设置。
        /// </summary>
        private void SaveSettings() {
            // A missing selection is stored as null rather than failing on ToString.
            Properties.Settings.Default.SearchParameter_ObjectType  = this.objectTypeComboBox.SelectedItem != null ? this.objectTypeComboBox.SelectedItem.ToString() : null;
            // The widths are read again from all columns. An empty result leaves the previously
            // stored string in place, so a grid with no columns does not erase saved widths.
            this.foundColumnWidthMaintainer.Save(this.foundDataGridView.Columns);
            var columnWidthData = this.foundColumnWidthMaintainer.Data;
            if (!string.IsNullOrEmpty(columnWidthData)) {
                Properties.Settings.Default.TagsSmartSearchForm_FoundDataGridViews_Columns = columnWidthData;
            }

            Properties.Settings.Default.TagsSmartSearchForm_Location = this.Location;
            Properties.Settings.Default.TagsSmartSearchForm_Size = this.Size;
            Properties.Settings.Default.Save();
        }

        /// <summary>
        /// 恢复窗体与表相关的设置。
        /// </summary>
        private void RestoreSettings() {
            var location = Properties.Settings.Default.TagsSmartSearchForm_Location;
            var size = Properties.Settings.Default.TagsSmartSearchForm_Size;
            // A zero width or height means no size was ever saved, so the designer layout is kept.
            if (size.Height != 0 && size.Width != 0) {
                var newLocation = Properties.Settings.Default.TagsSmartSearchForm_Location;
                var newSize = Properties.Settings.Default.TagsSmartSearchForm_Size;
                var workingArea = Screen.GetWorkingArea(this);
                // Example: the working area spans X 0..1920, and the saved X is 1800 with width
                // 400. Because 1800+400=2200 exceeds 1920, X moves to 0, and the width check below
                // then passes (0+400 ≤ 1920).
                if (newLocation.X < workingArea.Left || (newLocation.X + newSize.Width) > workingArea.Right) {
                    newLocation = new System.Drawing.Point(workingArea.Left, newLocation.Y);
                }

                // This is the same test done vertically, pulling the window up to the top of the
                // working area.
                if (newLocation.Y < workingArea.Top || (newLocation.Y + newSize.Height) > workingArea.Bottom) {
                    newLocation = new System.Drawing.Point(newLocation.X, workingArea.Top);
                }

                // The window shrinks only when it is still wider than the working area after
                // moving. For example, width 2500 at X 0 becomes 1920.
                if (newLocation.X + newSize.Width > workingArea.Right) {
                    newSize = new System.Drawing.Size(workingArea.Right - newLocation.X, newSize.Height);
                }

                if (newLocation.Y + newSize.Height > workingArea.Bottom) {
                    newSize = new System.Drawing.Size(newSize.Width, workingArea.Bottom - newLocation.Y);
                }

                this.Location = newLocation;
                this.Size = newSize;
            }
            // The stored string must be loaded into the maintainer before Restore can apply it to
            // the columns.
            this.foundColumnWidthMaintainer.Data = Properties.Settings.Default.TagsSmartSearchForm_FoundDataGridViews_Columns;
            this.foundColumnWidthMaintainer.Restore(this.foundDataGridView.Columns);
        }

        /// <summary>
        /// 调整按扭的状态。
        /// </summary>
        private void TuneButtons() {
            // The "show all" link appears only while the auto-filter reports a non-empty filter
            // status.
            var filterStatus = DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(this.foundDataGridView);
            this.showAllFoundLabel.Visible = !string.IsNullOrEmpty(filterStatus);
            this.nextButton.Enabled = !this.formPresenter.SearchResultPresenter.AllFetched;
            // Go To needs exactly one selected row, because GoToSelectedObject works from the
            // grid's selection.
            this.goToObjectButton.Enabled = this.foundDataGridView.SelectedRows.Count == 1;
        }

        /// <summary>
        /// A data-bound column takes its header from the DataColumn's Caption and is hidden when
        /// its "Hidden" extended property is true. Every column, bound or not, gets an auto-filter
        /// header cell that wraps its existing header.
        /// </summary>
        private void foundDataGridView_ColumnAdded(object sender, DataGridViewColumnEventArgs e) {
            if (e.Column.IsDataBound) {
                var column = this.formPresenter.SearchResultPresenter.Data.Columns[e.Column.DataPropertyName];
                e.Column.HeaderText = column.Caption;
                // When a "Hidden" entry is present, its value must be a bool or the cast throws.
                e.Column.Visible = !(column.ExtendedProperties.Contains("Hidden") &&
                                     (bool)column.ExtendedProperties["Hidden"]);
            }

            e.Column.HeaderCell = new DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell(e.Column.HeaderCell);
        }

        private void foundDataGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e) {
            // Each width change is stored at once for that single column.
            this.foundColumnWidthMaintainer.Save(e.Column);
        }

        private void dataGridViewFound_SelectionChanged(object sender, EventArgs e) {
            this.TuneButtons();
        }

        private void labShowAll_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            // Clears every auto-filter on the grid so that all loaded rows show again.
            DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(this.foundDataGridView);
        }

        /// <summary>
        /// The search runs in a fixed order: criteria, then RefreshData, then the first FetchNext
        /// if rows remain, then one binding reset and a button update.
        /// </summary>
        private void findButton_Click(object sender, EventArgs e) {
            var originCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            try {
                try {
                    // Notifications are paused so the grid is not redrawn row by row while the
                    // table is rebuilt. The inner finally turns them back on and calls
                    // ResetBindings(false), so the grid reloads once even if the search throws.
                    this.foundBindingSource.RaiseListChangedEvents = false;

                    this.formPresenter.tagId4Search = this.objectNumberTextBox.Text;
                    this.formPresenter.description4Search = this.descriptionTextBox.Text;
                    // The combo's Text is the displayed item, so the type is passed as a string.
                    this.formPresenter.tagType4Search = this.objectTypeComboBox.Text;

                    this.formPresenter.SearchResultPresenter.RefreshData();

                    if (!this.formPresenter.SearchResultPresenter.AllFetched) {
                        this.formPresenter.SearchResultPresenter.FetchNext();
                    }
                }
                finally {
                    this.foundBindingSource.RaiseListChangedEvents = true;
                    this.foundBindingSource.ResetBindings(false);
                }
                // This runs only after a successful search. The outer finally restores the cursor
                // in every case, and any exception still propagates.
                this.TuneButtons();
            }
            finally {
                this.Cursor = originCursor;
            }
        }

        /// <summary>
        /// Next appends the following batch to the same table, using the same paused-notification
        /// pattern as Find.
        /// </summary>
        private void nextButton_Click(object sender, EventArgs e) {
            var originCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            try {
                try {
                    this.foundBindingSource.RaiseListChangedEvents = false;
                    this.formPresenter.SearchResultPresenter.FetchNext();
                }
                finally {
                    this.foundBindingSource.RaiseListChangedEvents = true;
                    this.foundBindingSource.ResetBindings(false);
                }
                this.TuneButtons();
            }
            finally {
                this.Cursor = originCursor;
            }
        }

        private void btnGoTo_Click(object sender, EventArgs e) {
            // goToObjectButton has DialogResult Cancel, so on this modal dialog the click also
            // closes the form after this handler runs.
            Utilities.GoToSelectedObject(this.host, this.foundDataGridView);
        }

        private void dataGridViewFound_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e) {
            // RowIndex is -1 on the header row, which is ignored. PerformClick reuses the button's
            // handler, along with its dialog-closing result, and does nothing while the button is
            // disabled.
            if (e.RowIndex >= 0) {
                this.goToObjectButton.PerformClick();
            }
        }
        /// <summary>
        ///     <para>
        ///         清除用此对象占用的任何资源。它一般用来在释放此对象时，盛放资源管理器的容器。
        ///     </para>
        /// </summary>
        /// <param name="disposing">
        ///     当为<see langword="true" />时，释放此对象及它的容器对象所占用的源，否则，只释放此对象所占资源。
        /// </param>
        protected override void Dispose(bool disposing) {
            // The container owns foundBindingSource, which is created with it in
            // InitializeComponent.
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Both text boxes are two-way bound to the SearchParameter_ObjectNumber and
        /// SearchParameter_Description settings, updating on every change, so Settings.Save at
        /// close also persists them.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TagsSmartSearchForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.lbName = new System.Windows.Forms.Label();
            this.objectNumberTextBox = new System.Windows.Forms.TextBox();
            this.descriptionSearchScopeLabel = new System.Windows.Forms.Label();
            this.globalSearchScopeLabel = new System.Windows.Forms.Label();
            this.descriptionTextBox = new System.Windows.Forms.TextBox();
            this.nextButton = new System.Windows.Forms.Button();
            this.lbIndication = new System.Windows.Forms.Label();
            this.findButton = new System.Windows.Forms.Button();
            this.objectTypeComboBox = new System.Windows.Forms.ComboBox();
            this.foundDataGridView = new System.Windows.Forms.DataGridView();
            this.foundBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.closeButton = new System.Windows.Forms.Button();
            this.goToObjectButton = new System.Windows.Forms.Button();
            this.showAllFoundLabel = new System.Windows.Forms.LinkLabel();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.foundDataGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.foundBindingSource)).BeginInit();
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
            this.splitContainer2.Panel1.Controls.Add(this.splitContainer1);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.nextButton);
            this.splitContainer2.Panel2.Controls.Add(this.lbIndication);
            this.splitContainer2.Panel2.Controls.Add(this.findButton);
            this.splitContainer2.Panel2.Controls.Add(this.objectTypeComboBox);
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.lbName);
            this.splitContainer1.Panel1.Controls.Add(this.objectNumberTextBox);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.descriptionSearchScopeLabel);
            this.splitContainer1.Panel2.Controls.Add(this.globalSearchScopeLabel);
            this.splitContainer1.Panel2.Controls.Add(this.descriptionTextBox);
            // 
            // lbName
            // 
            resources.ApplyResources(this.lbName, "lbName");
            this.lbName.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbName.Name = "lbName";
            // 
            // objectNumberTextBox
            // 
            resources.ApplyResources(this.objectNumberTextBox, "objectNumberTextBox");
			this.objectNumberTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::FenveTor.AssetManagement.UI.Tags.Properties.Settings.Default, "SearchParameter_ObjectNumber", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.objectNumberTextBox.Name = "objectNumberTextBox";
			this.objectNumberTextBox.Text = global::FenveTor.AssetManagement.UI.Tags.Properties.Settings.Default.SearchParameter_ObjectNumber;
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
            // descriptionTextBox
            // 
            resources.ApplyResources(this.descriptionTextBox, "descriptionTextBox");
			this.descriptionTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", global::FenveTor.AssetManagement.UI.Tags.Properties.Settings.Default, "SearchParameter_Description", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.descriptionTextBox.Name = "descriptionTextBox";
			this.descriptionTextBox.Text = global::FenveTor.AssetManagement.UI.Tags.Properties.Settings.Default.SearchParameter_Description;
            // 
            // nextButton
            // 
            resources.ApplyResources(this.nextButton, "nextButton");
            this.nextButton.Name = "nextButton";
            this.nextButton.UseVisualStyleBackColor = true;
            this.nextButton.Click += new System.EventHandler(this.nextButton_Click);
            // 
            // lbIndication
            // 
            resources.ApplyResources(this.lbIndication, "lbIndication");
            this.lbIndication.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lbIndication.Name = "lbIndication";
            // 
            // findButton
            // 
            resources.ApplyResources(this.findButton, "findButton");
            this.findButton.Name = "findButton";
            this.findButton.UseVisualStyleBackColor = true;
            this.findButton.Click += new System.EventHandler(this.findButton_Click);
            // 
            // objectTypeComboBox
            // 
            this.objectTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.objectTypeComboBox, "objectTypeComboBox");
            this.objectTypeComboBox.FormattingEnabled = true;
            this.objectTypeComboBox.Name = "objectTypeComboBox";
            // 
            // foundDataGridView
            // 
            this.foundDataGridView.AllowUserToAddRows = false;
            this.foundDataGridView.AllowUserToDeleteRows = false;
            this.foundDataGridView.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(224, 224, 224);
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
            this.foundDataGridView.RowHeadersVisible = false;
            this.foundDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.foundDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.foundDataGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridViewFound_CellMouseDoubleClick);
            this.foundDataGridView.ColumnAdded += new System.Windows.Forms.DataGridViewColumnEventHandler(this.foundDataGridView_ColumnAdded);
            this.foundDataGridView.ColumnWidthChanged += new System.Windows.Forms.DataGridViewColumnEventHandler(this.foundDataGridView_ColumnWidthChanged);
            this.foundDataGridView.SelectionChanged += new System.EventHandler(this.dataGridViewFound_SelectionChanged);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.splitContainer2);
            this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // closeButton
            // 
            resources.ApplyResources(this.closeButton, "closeButton");
            this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.closeButton.Name = "closeButton";
            this.closeButton.UseVisualStyleBackColor = true;
            // 
            // goToObjectButton
            // 
            resources.ApplyResources(this.goToObjectButton, "goToObjectButton");
            this.goToObjectButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.goToObjectButton.Name = "goToObjectButton";
            this.goToObjectButton.UseVisualStyleBackColor = true;
            this.goToObjectButton.Click += new System.EventHandler(this.btnGoTo_Click);
            // 
            // showAllFoundLabel
            // 
            resources.ApplyResources(this.showAllFoundLabel, "showAllFoundLabel");
            this.showAllFoundLabel.Name = "showAllFoundLabel";
            this.showAllFoundLabel.TabStop = true;
            this.showAllFoundLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.labShowAll_LinkClicked);
            // 
            // TagsSmartSearchForm
            // 
            this.AcceptButton = this.findButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.showAllFoundLabel);
            this.Controls.Add(this.goToObjectButton);
            this.Controls.Add(this.closeButton);
            this.Controls.Add(this.foundDataGridView);
            this.Controls.Add(this.groupBox1);
            this.Name = "TagsSmartSearchForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SmartSearchForm_FormClosing);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            this.splitContainer2.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.foundDataGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.foundBindingSource)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
