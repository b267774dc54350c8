namespace FenveTor.AssetManagement.UI.WhereUsed
{
    partial class WhereUsedUIExtensionComposer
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

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            // 
            // UIExtensionComposer
            // 
            this.DisplayName = "AssetManagementWhereUsed";
            this.DataInitialize += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs>(this.WhereUsedUIExtensionComposer_DataInitialize);
            this.DataRelease += new System.EventHandler(this.WhereUsedUIExtensionComposer_DataRelease);
            this.ExtensionRegister += new System.EventHandler<FenveTor.InnoCielo.Meridian.Design.ExtensionRegisterEventArgs>(this.UIExtensionComposer_ExtensionRegister);

        }

        #endregion
    }
}
