using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Settings.Environment
{
    partial class UserInterfaceForm
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserInterfaceForm));
            this.labViewDocuments = new System.Windows.Forms.Label();
            this.labViewTags = new System.Windows.Forms.Label();
            this.documentTemplateViewComboBox = new System.Windows.Forms.ComboBox();
            this.tagTemplateViewComboBox = new System.Windows.Forms.ComboBox();
            this.tagSyncReportsDocTypeComboBox = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // labViewDocuments
            // 
            this.labViewDocuments.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.labViewDocuments, "labViewDocuments");
            this.labViewDocuments.Name = "labViewDocuments";
            // 
            // labViewTags
            // 
            this.labViewTags.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.labViewTags, "labViewTags");
            this.labViewTags.Name = "labViewTags";
            // 
            // documentTemplateViewComboBox
            // 
            this.documentTemplateViewComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.documentTemplateViewComboBox, "documentTemplateViewComboBox");
            this.documentTemplateViewComboBox.FormattingEnabled = true;
            this.documentTemplateViewComboBox.Name = "documentTemplateViewComboBox";
            // 
            // tagTemplateViewComboBox
            // 
            this.tagTemplateViewComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagTemplateViewComboBox, "tagTemplateViewComboBox");
            this.tagTemplateViewComboBox.FormattingEnabled = true;
            this.tagTemplateViewComboBox.Name = "tagTemplateViewComboBox";
            // 
            // tagSyncReportsDocTypeComboBox
            // 
            this.tagSyncReportsDocTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagSyncReportsDocTypeComboBox, "tagSyncReportsDocTypeComboBox");
            this.tagSyncReportsDocTypeComboBox.FormattingEnabled = true;
            this.tagSyncReportsDocTypeComboBox.Name = "tagSyncReportsDocTypeComboBox";
            // 
            // label1
            // 
            this.label1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Caption = "AMM User Interface";
            this.Controls.Add(this.tagSyncReportsDocTypeComboBox);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.tagTemplateViewComboBox);
            this.Controls.Add(this.documentTemplateViewComboBox);
            this.Controls.Add(this.labViewTags);
            this.Controls.Add(this.labViewDocuments);
            this.Name = "UserInterfaceForm";
            this.ReadOnlyChanged += new System.EventHandler(this.UserInterfaceForm_ReadOnlyChanged);
            this.DataValidating += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageDataValidateEventArgs>(this.UserInterfaceForm_DataValidating);
            this.DataValidated += new System.EventHandler(this.UserInterfaceForm_DataValidated);
            this.DataInitialize += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs>(this.UserInterfaceForm_DataInitialize);
            this.DataRelease += new System.EventHandler(this.UserInterfaceForm_DataRelease);
            this.Shown += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs>(this.UserInterfaceForm_Shown);
            this.ResumeLayout(false);

        }

        #endregion
        private System.Windows.Forms.Label labViewDocuments;
        private System.Windows.Forms.Label labViewTags;
        private System.Windows.Forms.ComboBox documentTemplateViewComboBox;
        private System.Windows.Forms.ComboBox tagTemplateViewComboBox;
        private ComboBox tagSyncReportsDocTypeComboBox;
        private Label label1;
    }


}
