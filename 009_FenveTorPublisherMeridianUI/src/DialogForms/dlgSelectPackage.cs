/*
 * Fills a single-select list with the repository's packages, one row each for name, description
 * and status. Each row's Tag holds its package object, and PackageID reads the ID back from that
 * object. OK is enabled only while a row with a non-negative ID is selected.
 */
namespace FenveTor.Publisher.MeridianUI.DialogForms
{
    using System;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    using FenveTor.EnterpriseService.Contracts.Dms;
    using FenveTor.InnoCielo.Meridian.Server;
    using FenveTor.Publisher.MeridianAPI;

    /// <summary>
    /// Picks the export package of the vault a document is added to. Only open packages are listed
    /// unless includeClosed is set; within a project scope, packages of other projects are left out.
    /// </summary>
    public class dlgSelectPackage : Form
    {
        private ListView lvPackages;
        private Label lblMessage;
        private Button btnOK;
        private Button btnCancel;

        public dlgSelectPackage(BCRepository repository, string projectScopeID, bool includeClosed)
        {
            InitializeComponent();
            try
            {
                string server, repositoryName;
                var services = Utils.RepositoryServiceHelper(repository, out server, out repositoryName);
                // The scope ID is resolved to the folder's Name, which is then compared with each
                // package's ProjectName. A null or empty ID gives null, and then no project filter
                // is applied.
                var project = string.IsNullOrEmpty(projectScopeID) ? null : repository.GetFSObject(projectScopeID).Name;
                var packages = services.CollectionsService.GetAllCollections(repositoryName, 0, int.MaxValue)
                    .Where(p => includeClosed || p.Status == _BcEsCollectionStatus.Open)
                    .Where(p => string.IsNullOrEmpty(p.ProjectName) || project == null || string.Equals(p.ProjectName, project, StringComparison.OrdinalIgnoreCase));
                foreach (var package in packages)
                {
                    // The three values fill the Name, Description and Status columns in order.
                    lvPackages.Items.Add(new ListViewItem(new[] { package.Name, package.Description, package.Status.ToString() }) { Tag = package });
                }
                // An empty result shows a message in place of the selection prompt.
                lblMessage.Text = lvPackages.Items.Count == 0 ? "There is no package to add documents to." : "Select the package:";
            }
            catch (Exception exception)
            {
                // A failed load shows only the exception's message, and any rows added before the
                // failure stay in the list.
                lblMessage.Text = exception.Message;
            }
        }

        /// <summary>
        /// The ID of the selected package, -1 when none is selected.
        /// </summary>
        public int PackageID
        {
            // The cast depends on Tag having been set to a BceCollection when the row was added.
            get { return lvPackages.SelectedItems.Count == 0 ? -1 : ((BceCollection)lvPackages.SelectedItems[0].Tag).ID; }
        }

        private void lvPackages_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing the selection gives -1 and disables OK again.
            btnOK.Enabled = PackageID >= 0;
        }

        private void InitializeComponent()
        {
            lblMessage = new Label { Location = new Point(12, 9), Size = new Size(420, 30) };
            lvPackages = new ListView { Name = "lvPackages", View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false, Location = new Point(12, 42), Size = new Size(420, 200) };
            lvPackages.Columns.Add("Name", 150);
            lvPackages.Columns.Add("Description", 190);
            lvPackages.Columns.Add("Status", 76);
            btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Enabled = false, Location = new Point(276, 252), Size = new Size(75, 23) };
            btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(357, 252), Size = new Size(75, 23) };
            lvPackages.SelectedIndexChanged += lvPackages_SelectedIndexChanged;
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(444, 287);
            Controls.AddRange(new Control[] { lblMessage, lvPackages, btnOK, btnCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "dlgSelectPackage";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Add to Export Package";
        }
    }
}
