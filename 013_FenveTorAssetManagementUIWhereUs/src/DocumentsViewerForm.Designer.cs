namespace FenveTor.AssetManagement.UI.WhereUsed
{
    partial class DocumentsViewerForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Viewer control.
        /// </summary>
        private AxFenveTor.InnoCielo.Interop.AMViewX2Ex.AxAMViewX axAMViewX1;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DocumentsViewerForm));
            this.axAMViewX1 = new AxFenveTor.InnoCielo.Interop.AMViewX2Ex.AxAMViewX();
            ((System.ComponentModel.ISupportInitialize)(this.axAMViewX1)).BeginInit();
            this.SuspendLayout();
            // 
            // axAMViewX1
            // 
            resources.ApplyResources(this.axAMViewX1, "axAMViewX1");
            this.axAMViewX1.Name = "axAMViewX1";
            this.axAMViewX1.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axAMViewX1.OcxState")));
            // 
            // DocumentsViewerForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.axAMViewX1);
            this.Name = "DocumentsViewerForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DocumentsViewer_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.DocumentsViewerForm_FormClosed);
            this.Load += new System.EventHandler(this.DocumentsViewerForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.axAMViewX1)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
