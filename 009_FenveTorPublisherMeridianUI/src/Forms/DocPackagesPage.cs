/*
 * Shows the export packages that contain the current document as a host extension page, in a
 * read-only grid filled from the repository's collections service. Data loads once, on the first
 * Shown event. It loads again only after DataInitialize clears the _gotData flag. If loading
 * fails, the grid shows a list of error messages in place of packages. A right click on a package
 * row selects that row and opens a menu that can open the package in the enterprise web site or at
 * its portal URL. A script page event decides whether the page is visible.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;

using FenveTor.EnterpriseService.Contracts;
using FenveTor.EnterpriseService.Contracts.Dms;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Interop.AMEdmUI;
using FenveTor.InnoCielo.Interop.AMAutoEx;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.Publisher.MeridianUI.Properties;
using FenveTor.Publisher.MeridianAPI;
using FenveTor.Publisher.MeridianAPI.Local;

namespace FenveTor.Publisher.MeridianUI.Forms
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public partial class DocPackagesPage : BCExtensionPageControl{

        /// <summary>
        /// True only when the host's current object is a BCDocument.
        /// </summary>
        private bool RunTimenMode => this.ExtensionHost.CurrentObject is BCDocument;

        /// <summary>
        /// Set after the first Shown attempt, whether it succeeded or not, so later Shown events do
        /// not query the server again. DataInitialize resets it to force a reload.
        /// </summary>
        private bool _gotData = false;

        public DocPackagesPage(){
            InitializeComponent();
        }

        private void DocPackagesPage_DataInitialize(object sender, InitializeEventArgs e){
            _gotData = false;
        }

        private void DocPackagesPage_DataValidating(object sender, PageDataValidateEventArgs e){
            
        }

        private void DocPackagesPage_DataValidated(object sender, EventArgs e){
         
        }

        private void DocPackagesPage_ReadOnlyChanged(object sender, EventArgs e){

        }

        private void DocPackagesPage_VisibilityCheck(object sender, System.ComponentModel.CancelEventArgs e){

            // The page stays visible unless the script event returns an actual bool false. A null
            // or non-bool result keeps the default.
            bool visible = true;

            // disabilita la Tab pages di script configurata: eventuale codice in Script ufficiale ...
            if (((IAMMetaDataService)((DisposableObject)this.ExtensionHost.ScriptObjects).UnderlyingObject).MetaData is IAEMetaData10 metaData10){
                // ... viene comunque chiamato sui client con codice sorgente dello script
                object args = null;
                // "ExportPackagesPage" is the page event name the script handles, so a script can
                // hide this tab.
                var result = metaData10.FirePageEvent("ExportPackagesPage", 0, ref args);
                if (result is bool) visible = (bool)result;             
            }
            e.Cancel = !visible;
            return;
        }

        private void DocPackagesPage_Shown(object sender, PageShowEventArgs e){

            // Skips reloading while the grid already holds data or an error list for the current
            // object.
            if (_gotData) return;

            // Declared outside the try so the catch can name them in its messages. They stay null
            // if the helper throws before assigning them.
            string server = null;
            string repo = null;

            try{
                this.SuspendLayout();
                this.Cursor = Cursors.WaitCursor;

                var rsh = Utils.RepositoryServiceHelper(
                    this.ExtensionHost.Repository, out server, out repo
                );

                // Assumes the current object is a BCDocument. Any other object makes this throw,
                // and the error list is shown.
                var documentID = (this.ExtensionHost.CurrentObject as BCDocument).GlobalID;

                // Requests every package for the document in one page: offset 0, count
                // int.MaxValue.
                var list = rsh.CollectionsService.GetPackagesForDocument(
                    repo, documentID, 0, int.MaxValue
                );

                this.dataGridView1.AutoGenerateColumns = false;
                if (this.dataGridView1.ColumnCount < 2){
                    this.dataGridView1.Columns.Clear();
                    this.dataGridView1.Columns.AddRange(
                        this.clName,
                        this.clType, this.clStatus, this.clDescription,
                        this.clCreated, this.clJob, this.clRecipient, this.clCompany
                    );
                }

                this.dataGridView1.DataSource = list;
            }
            catch (Exception x){

                // Error rows are FailedErrorMessage objects, not packages, so the grid builds its
                // columns from them in place of the package columns.
                this.dataGridView1.AutoGenerateColumns = true;
                this.dataGridView1.Columns.Clear();

                // A timeout is reported as the server being unavailable, with the server name. Any
                // other exception shows its own message.
                string error = x is TimeoutException
                    ? string.Format(PublisherMeridianUIResources.Timeout_ServerNotAvailable, server)
                    : x.Message;

                var msg = new List<object>{
                    new FailedErrorMessage<string>(PublisherMeridianUIResources.AccessPackagesFailed),
                    new FailedErrorMessage<string>($"Server: \"{server}\""),
                    new FailedErrorMessage<string>($"Repository: \"{repo}\""),
                    new FailedErrorMessage<string>(error)
                };
                dataGridView1.DataSource = msg;
            }
            finally{
                // Runs on success and on failure, so layout and cursor are always restored.
                this.ResumeLayout();
                this.Cursor = Cursors.Default;
            }
            // Also reached after an error, so a failed load is not retried until the next
            // DataInitialize.
            _gotData = true;
        }
        
        private void DocPackagesPage_Hidden(object sender, EventArgs e){

        }

        private void DocPackagesPage_DataRelease(object sender, EventArgs e){

        }
        
        #region Context Menu

        private void ShowPackageMenuItem_Click(object sender, EventArgs e){

            // CurrentRow is the clicked row, because the context-menu handler moves the current
            // cell there before the menu opens.
            var row = this.dataGridView1.CurrentRow;

            string url = null;
            try{
                var rsh = Utils.RepositoryServiceHelper(
                    this.ExtensionHost.Repository, out var server, out var repo
                );
                var rootURL = rsh.ConfigurationService.GetEnterpriseServiceWebRootURL(false);
                // The URL is the enterprise web root plus the repository name and the package ID,
                // using the Package view category.
                url = $"{rootURL}?RN={repo}&ViewCat=Package&PackageID={((BceCollection)row.DataBoundItem).ID}";

                Process.Start(url);
            }
            catch (Exception x){

                // url is still null here if the helper or the root-URL call threw, so the message
                // may show an empty URL.
                string msg = string.Format(PublisherMeridianUIResources.ShowPackagesFailed, url, x.Message);
                MessageBox.Show(this.ExtensionHost,
                             msg, this.Caption, 
                             MessageBoxButtons.OK, MessageBoxIcon.Error
                );
            }
        }

        private void OpenPackageInPortalMenuItem_Click(object sender, EventArgs e){

            var row = this.dataGridView1.CurrentRow;

            string url = null;
            try{
                var rsh = Utils.RepositoryServiceHelper(
                    this.ExtensionHost.Repository, out var server, out var repo
                );
                url = ((BceCollection)row.DataBoundItem).PortalURL;
                // Rows without a portal URL are skipped silently, and any exception is swallowed.
                if (!string.IsNullOrEmpty(url)) Process.Start(url);
            }
            catch (Exception){ }
        }

        private void dataGridView1_CellContextMenuStripNeeded(object sender, DataGridViewCellContextMenuStripNeededEventArgs e){

            // Negative indices mean a header cell, which gets no menu.
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
             
            var row = this.dataGridView1.Rows[e.RowIndex];
            // Error-message rows are not BceCollection items, so they get no menu.
            if (!(row.DataBoundItem is BceCollection)) return;
            
            row.Selected = true;
            // Moving the current cell makes CurrentRow, which the click handlers read, point at
            // the clicked row.
            this.dataGridView1.CurrentCell = row.Cells[e.ColumnIndex];
            e.ContextMenuStrip = contextMenuStrip1;
        }

        private void dataGridView1_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e){

            // Mono's grid never raises CellContextMenuStripNeeded: a right click asks the same handler
            // and the grid shows the menu it gives (none on message rows).
            if (e.Button != MouseButtons.Right) return;
            var needed = new DataGridViewCellContextMenuStripNeededEventArgs(e.ColumnIndex, e.RowIndex);
            dataGridView1_CellContextMenuStripNeeded(sender, needed);
            // A null result clears any menu left from an earlier row, so message rows and headers
            // show nothing.
            this.dataGridView1.ContextMenuStrip = needed.ContextMenuStrip;
        }

        private void dataGridView1_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e){

            // Dates are shown in local time. ToLocalTime treats values of Unspecified kind as UTC.
            if (e.Value is DateTime dt) e.Value = dt.ToLocalTime();
        }        

        private void DataGridView1_SelectionChanged(object sender, EventArgs e){
            
            bool hasPortalURL = false;

            var row = this.dataGridView1.CurrentRow;
            try{
                var rsh = Utils.RepositoryServiceHelper(this.ExtensionHost.Repository, out var server, out var repo);
                // A null CurrentRow or an error-message row makes this line throw. The catch then
                // leaves the portal item disabled.
                if (!string.IsNullOrEmpty(((BceCollection)row.DataBoundItem).PortalURL))
                    hasPortalURL = true;
            }
            catch (Exception){
            }
            this.OpenPackageInPortalMenuItem.Enabled = hasPortalURL;
        }
        #endregion
    }
}
