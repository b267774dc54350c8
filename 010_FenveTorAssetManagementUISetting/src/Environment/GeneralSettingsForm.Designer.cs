namespace FenveTor.AssetManagement.UI.Settings.Environment
{
    partial class GeneralSettingsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GeneralSettingsForm));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.labObjectNumber = new System.Windows.Forms.Label();
            this.tagIdPropertyComboBox = new System.Windows.Forms.ComboBox();
            this.labObjectDescription = new System.Windows.Forms.Label();
            this.tagDescriptionPropertyComboBox = new System.Windows.Forms.ComboBox();
            this.labObjectIndication = new System.Windows.Forms.Label();
            this.tagObjectIndicationProperty = new System.Windows.Forms.ComboBox();
            this.labAssetApp = new System.Windows.Forms.Label();
            this.tagApplicationPropertyComboBox = new System.Windows.Forms.ComboBox();
            this.labObjectDocType = new System.Windows.Forms.Label();
            this.tagDocumentTypeComboBox = new System.Windows.Forms.ComboBox();
            this.labObjectSearchScope = new System.Windows.Forms.Label();
            this.tagGlobalSearchScopeComboBox = new System.Windows.Forms.ComboBox();
            this.selectableNewObjectsFolderCheckBox = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.labReferenceDiraction = new System.Windows.Forms.Label();
            this.referenceIncomingRefenceForDocumentComboBox = new System.Windows.Forms.ComboBox();
            this.labReferenceType = new System.Windows.Forms.Label();
            this.referenceReferenceTypeComboBox = new System.Windows.Forms.ComboBox();
            this.referenceTag2TagReferencesVisibilityCheckBox = new System.Windows.Forms.CheckBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.labDocsIndication = new System.Windows.Forms.Label();
            this.documentIdPropertyComboBox = new System.Windows.Forms.ComboBox();
            this.labDocsDescription1 = new System.Windows.Forms.Label();
            this.documentDescriptionPropertyComboBox = new System.Windows.Forms.ComboBox();
            this.labDocsDescription2 = new System.Windows.Forms.Label();
            this.documentDescription2PropertyComboBox = new System.Windows.Forms.ComboBox();
            this.labDocSearchScope = new System.Windows.Forms.Label();
            this.documentGlobalSearchScopeComboBox = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.refPlaceholderDocumentTypeComboBox = new System.Windows.Forms.ComboBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.labPrefferedProperty = new System.Windows.Forms.Label();
            this.otherStatusMaintenancePropertyComboBox = new System.Windows.Forms.ComboBox();
            this.ErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.textsearchRegularExpressionTextBox = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider)).BeginInit();
            this.groupBox5.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.labObjectNumber);
            this.groupBox1.Controls.Add(this.tagIdPropertyComboBox);
            this.groupBox1.Controls.Add(this.labObjectDescription);
            this.groupBox1.Controls.Add(this.tagDescriptionPropertyComboBox);
            this.groupBox1.Controls.Add(this.labObjectIndication);
            this.groupBox1.Controls.Add(this.tagObjectIndicationProperty);
            this.groupBox1.Controls.Add(this.labAssetApp);
            this.groupBox1.Controls.Add(this.tagApplicationPropertyComboBox);
            this.groupBox1.Controls.Add(this.labObjectDocType);
            this.groupBox1.Controls.Add(this.tagDocumentTypeComboBox);
            this.groupBox1.Controls.Add(this.labObjectSearchScope);
            this.groupBox1.Controls.Add(this.tagGlobalSearchScopeComboBox);
            this.groupBox1.Controls.Add(this.selectableNewObjectsFolderCheckBox);
            this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // labObjectNumber
            // 
            resources.ApplyResources(this.labObjectNumber, "labObjectNumber");
            this.labObjectNumber.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labObjectNumber.Name = "labObjectNumber";
            // 
            // tagIdPropertyComboBox
            // 
            this.tagIdPropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagIdPropertyComboBox, "tagIdPropertyComboBox");
            this.tagIdPropertyComboBox.FormattingEnabled = true;
            this.tagIdPropertyComboBox.Name = "tagIdPropertyComboBox";
            // 
            // labObjectDescription
            // 
            resources.ApplyResources(this.labObjectDescription, "labObjectDescription");
            this.labObjectDescription.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labObjectDescription.Name = "labObjectDescription";
            // 
            // tagDescriptionPropertyComboBox
            // 
            this.tagDescriptionPropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagDescriptionPropertyComboBox, "tagDescriptionPropertyComboBox");
            this.tagDescriptionPropertyComboBox.FormattingEnabled = true;
            this.tagDescriptionPropertyComboBox.Name = "tagDescriptionPropertyComboBox";
            // 
            // labObjectIndication
            // 
            resources.ApplyResources(this.labObjectIndication, "labObjectIndication");
            this.labObjectIndication.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labObjectIndication.Name = "labObjectIndication";
            // 
            // tagObjectIndicationProperty
            // 
            this.tagObjectIndicationProperty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagObjectIndicationProperty, "tagObjectIndicationProperty");
            this.tagObjectIndicationProperty.FormattingEnabled = true;
            this.tagObjectIndicationProperty.Name = "tagObjectIndicationProperty";
            // 
            // labAssetApp
            // 
            resources.ApplyResources(this.labAssetApp, "labAssetApp");
            this.labAssetApp.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labAssetApp.Name = "labAssetApp";
            // 
            // tagApplicationPropertyComboBox
            // 
            this.tagApplicationPropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagApplicationPropertyComboBox, "tagApplicationPropertyComboBox");
            this.tagApplicationPropertyComboBox.FormattingEnabled = true;
            this.tagApplicationPropertyComboBox.Name = "tagApplicationPropertyComboBox";
            // 
            // labObjectDocType
            // 
            resources.ApplyResources(this.labObjectDocType, "labObjectDocType");
            this.labObjectDocType.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labObjectDocType.Name = "labObjectDocType";
            // 
            // tagDocumentTypeComboBox
            // 
            this.tagDocumentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagDocumentTypeComboBox, "tagDocumentTypeComboBox");
            this.tagDocumentTypeComboBox.FormattingEnabled = true;
            this.tagDocumentTypeComboBox.Name = "tagDocumentTypeComboBox";
            // 
            // labObjectSearchScope
            // 
            resources.ApplyResources(this.labObjectSearchScope, "labObjectSearchScope");
            this.labObjectSearchScope.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labObjectSearchScope.Name = "labObjectSearchScope";
            // 
            // tagGlobalSearchScopeComboBox
            // 
            this.tagGlobalSearchScopeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.tagGlobalSearchScopeComboBox, "tagGlobalSearchScopeComboBox");
            this.tagGlobalSearchScopeComboBox.FormattingEnabled = true;
            this.tagGlobalSearchScopeComboBox.Name = "tagGlobalSearchScopeComboBox";
            // 
            // selectableNewObjectsFolderCheckBox
            // 
            resources.ApplyResources(this.selectableNewObjectsFolderCheckBox, "selectableNewObjectsFolderCheckBox");
            this.selectableNewObjectsFolderCheckBox.Name = "selectableNewObjectsFolderCheckBox";
            this.selectableNewObjectsFolderCheckBox.UseVisualStyleBackColor = true;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.labReferenceDiraction);
            this.groupBox2.Controls.Add(this.referenceIncomingRefenceForDocumentComboBox);
            this.groupBox2.Controls.Add(this.labReferenceType);
            this.groupBox2.Controls.Add(this.referenceReferenceTypeComboBox);
            this.groupBox2.Controls.Add(this.referenceTag2TagReferencesVisibilityCheckBox);
            this.groupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // labReferenceDiraction
            // 
            resources.ApplyResources(this.labReferenceDiraction, "labReferenceDiraction");
            this.labReferenceDiraction.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labReferenceDiraction.Name = "labReferenceDiraction";
            // 
            // referenceIncomingRefenceForDocumentComboBox
            // 
            this.referenceIncomingRefenceForDocumentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.referenceIncomingRefenceForDocumentComboBox, "referenceIncomingRefenceForDocumentComboBox");
            this.referenceIncomingRefenceForDocumentComboBox.FormattingEnabled = true;
            this.referenceIncomingRefenceForDocumentComboBox.Name = "referenceIncomingRefenceForDocumentComboBox";
            // 
            // labReferenceType
            // 
            resources.ApplyResources(this.labReferenceType, "labReferenceType");
            this.labReferenceType.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labReferenceType.Name = "labReferenceType";
            // 
            // referenceReferenceTypeComboBox
            // 
            this.referenceReferenceTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.referenceReferenceTypeComboBox, "referenceReferenceTypeComboBox");
            this.referenceReferenceTypeComboBox.FormattingEnabled = true;
            this.referenceReferenceTypeComboBox.Name = "referenceReferenceTypeComboBox";
            // 
            // referenceTag2TagReferencesVisibilityCheckBox
            // 
            resources.ApplyResources(this.referenceTag2TagReferencesVisibilityCheckBox, "referenceTag2TagReferencesVisibilityCheckBox");
            this.referenceTag2TagReferencesVisibilityCheckBox.Name = "referenceTag2TagReferencesVisibilityCheckBox";
            this.referenceTag2TagReferencesVisibilityCheckBox.UseVisualStyleBackColor = true;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.labDocsIndication);
            this.groupBox3.Controls.Add(this.documentIdPropertyComboBox);
            this.groupBox3.Controls.Add(this.labDocsDescription1);
            this.groupBox3.Controls.Add(this.documentDescriptionPropertyComboBox);
            this.groupBox3.Controls.Add(this.labDocsDescription2);
            this.groupBox3.Controls.Add(this.documentDescription2PropertyComboBox);
            this.groupBox3.Controls.Add(this.labDocSearchScope);
            this.groupBox3.Controls.Add(this.documentGlobalSearchScopeComboBox);
            this.groupBox3.Controls.Add(this.label1);
            this.groupBox3.Controls.Add(this.refPlaceholderDocumentTypeComboBox);
            this.groupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // labDocsIndication
            // 
            resources.ApplyResources(this.labDocsIndication, "labDocsIndication");
            this.labDocsIndication.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labDocsIndication.Name = "labDocsIndication";
            // 
            // documentIdPropertyComboBox
            // 
            this.documentIdPropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.documentIdPropertyComboBox, "documentIdPropertyComboBox");
            this.documentIdPropertyComboBox.FormattingEnabled = true;
            this.documentIdPropertyComboBox.Name = "documentIdPropertyComboBox";
            // 
            // labDocsDescription1
            // 
            resources.ApplyResources(this.labDocsDescription1, "labDocsDescription1");
            this.labDocsDescription1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labDocsDescription1.Name = "labDocsDescription1";
            // 
            // documentDescriptionPropertyComboBox
            // 
            this.documentDescriptionPropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.documentDescriptionPropertyComboBox, "documentDescriptionPropertyComboBox");
            this.documentDescriptionPropertyComboBox.FormattingEnabled = true;
            this.documentDescriptionPropertyComboBox.Name = "documentDescriptionPropertyComboBox";
            // 
            // labDocsDescription2
            // 
            resources.ApplyResources(this.labDocsDescription2, "labDocsDescription2");
            this.labDocsDescription2.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labDocsDescription2.Name = "labDocsDescription2";
            // 
            // documentDescription2PropertyComboBox
            // 
            this.documentDescription2PropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.documentDescription2PropertyComboBox, "documentDescription2PropertyComboBox");
            this.documentDescription2PropertyComboBox.FormattingEnabled = true;
            this.documentDescription2PropertyComboBox.Name = "documentDescription2PropertyComboBox";
            // 
            // labDocSearchScope
            // 
            resources.ApplyResources(this.labDocSearchScope, "labDocSearchScope");
            this.labDocSearchScope.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labDocSearchScope.Name = "labDocSearchScope";
            // 
            // documentGlobalSearchScopeComboBox
            // 
            this.documentGlobalSearchScopeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.documentGlobalSearchScopeComboBox, "documentGlobalSearchScopeComboBox");
            this.documentGlobalSearchScopeComboBox.FormattingEnabled = true;
            this.documentGlobalSearchScopeComboBox.Name = "documentGlobalSearchScopeComboBox";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label1.Name = "label1";
            // 
            // refPlaceholderDocumentTypeComboBox
            // 
            this.refPlaceholderDocumentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.refPlaceholderDocumentTypeComboBox, "refPlaceholderDocumentTypeComboBox");
            this.refPlaceholderDocumentTypeComboBox.FormattingEnabled = true;
            this.refPlaceholderDocumentTypeComboBox.Name = "refPlaceholderDocumentTypeComboBox";
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.labPrefferedProperty);
            this.groupBox4.Controls.Add(this.otherStatusMaintenancePropertyComboBox);
            this.groupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // labPrefferedProperty
            // 
            resources.ApplyResources(this.labPrefferedProperty, "labPrefferedProperty");
            this.labPrefferedProperty.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.labPrefferedProperty.Name = "labPrefferedProperty";
            // 
            // otherStatusMaintenancePropertyComboBox
            // 
            this.otherStatusMaintenancePropertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.otherStatusMaintenancePropertyComboBox, "otherStatusMaintenancePropertyComboBox");
            this.otherStatusMaintenancePropertyComboBox.FormattingEnabled = true;
            this.otherStatusMaintenancePropertyComboBox.Name = "otherStatusMaintenancePropertyComboBox";
            // 
            // ErrorProvider
            // 
            this.ErrorProvider.BlinkRate = 0;
            this.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.ErrorProvider.ContainerControl = this;
            // 
            // textsearchRegularExpressionTextBox
            // 
            resources.ApplyResources(this.textsearchRegularExpressionTextBox, "textsearchRegularExpressionTextBox");
            this.textsearchRegularExpressionTextBox.Name = "textsearchRegularExpressionTextBox";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label2.Name = "label2";
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.label2);
            this.groupBox5.Controls.Add(this.textsearchRegularExpressionTextBox);
            this.groupBox5.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.groupBox5, "groupBox5");
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.TabStop = false;
            // 
            // GeneralSettingsForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Caption = "AMM Settings";
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox5);
            this.Name = "GeneralSettingsForm";
            this.ReadOnlyChanged += new System.EventHandler(this.SettingsForm_ReadOnlyChanged);
            this.DataValidating += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageDataValidateEventArgs>(this.GeneralSettingsForm_DataValidating);
            this.DataValidated += new System.EventHandler(this.GeneralSettingsForm_DataValidated);
            this.DataInitialize += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs>(this.GeneralSettingsForm_DataInitialize);
            this.DataRelease += new System.EventHandler(this.GeneralSettingsForm_DataRelease);
            this.Shown += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.PageShowEventArgs>(this.GeneralSettingsForm_Shown);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ErrorProvider)).EndInit();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox tagIdPropertyComboBox;
        private System.Windows.Forms.Label labObjectNumber;
        private System.Windows.Forms.Label labObjectDocType;
        private System.Windows.Forms.ComboBox tagApplicationPropertyComboBox;
        private System.Windows.Forms.Label labAssetApp;
        private System.Windows.Forms.ComboBox tagObjectIndicationProperty;
        private System.Windows.Forms.Label labObjectIndication;
        private System.Windows.Forms.ComboBox tagDescriptionPropertyComboBox;
        private System.Windows.Forms.Label labObjectDescription;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ComboBox referenceReferenceTypeComboBox;
        private System.Windows.Forms.Label labReferenceType;
        private System.Windows.Forms.ComboBox referenceIncomingRefenceForDocumentComboBox;
        private System.Windows.Forms.Label labReferenceDiraction;
        private System.Windows.Forms.ComboBox tagGlobalSearchScopeComboBox;
        private System.Windows.Forms.Label labObjectSearchScope;
        private System.Windows.Forms.ComboBox tagDocumentTypeComboBox;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.ComboBox documentGlobalSearchScopeComboBox;
        private System.Windows.Forms.Label labDocSearchScope;
        private System.Windows.Forms.ComboBox documentDescription2PropertyComboBox;
        private System.Windows.Forms.Label labDocsDescription2;
        private System.Windows.Forms.ComboBox documentDescriptionPropertyComboBox;
        private System.Windows.Forms.Label labDocsDescription1;
        private System.Windows.Forms.ComboBox documentIdPropertyComboBox;
        private System.Windows.Forms.Label labDocsIndication;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.ComboBox otherStatusMaintenancePropertyComboBox;
        private System.Windows.Forms.Label labPrefferedProperty;
        private System.Windows.Forms.ErrorProvider ErrorProvider;
        private System.Windows.Forms.CheckBox referenceTag2TagReferencesVisibilityCheckBox;
        private System.Windows.Forms.CheckBox selectableNewObjectsFolderCheckBox;
        private System.Windows.Forms.ComboBox refPlaceholderDocumentTypeComboBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox groupBox5;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox textsearchRegularExpressionTextBox;
    }
}
