/*
 * Lets the user pick a publishing job and one of that job's target systems. The job box is filled
 * in array order. Setting index 0 raises SelectedIndexChanged, whose handler refills the target
 * box from the job's TargetSystems and enables OK only when Route is non-null. Job and Route turn
 * combo indexes straight back into array indexes, so the items must stay in the same order as the
 * arrays.
 */
namespace FenveTor.Publisher.MeridianUI.DialogForms
{
    using System;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;

    /// <summary>
    /// Asks for the publishing job and the target of the job a document goes to. Route holds the
    /// job and the target's position in the job's target list.
    /// </summary>
    public class OpenJobDialog : Form
    {
        private readonly PublishingConfiguration[] _jobs;
        /// <summary>
        /// Starts true, which matches the check box being visible by default.
        /// </summary>
        private bool _batchProcessing = true;
        private Label lblVault;
        private Label lblJob;
        private ComboBox cbJob;
        private Label lblTarget;
        private ComboBox cbTarget;
        private CheckBox chbApplyForAll;
        private Button btnOK;
        private Button btnCancel;

        public OpenJobDialog(PublishingConfiguration[] jobs, string machineName, string vaultName)
        {
            InitializeComponent();
            // A null array becomes empty, so the Select and the index lookups do not throw. The
            // job box then stays empty and OK stays disabled.
            _jobs = jobs ?? new PublishingConfiguration[0];
            lblVault.Text = string.Format("Vault: {0} on {1}", vaultName, machineName);
            cbJob.Items.AddRange(_jobs.Select(j => (object)(j.DisplayName ?? j.Name)).ToArray());
            if (cbJob.Items.Count > 0) cbJob.SelectedIndex = 0;
        }

        public string Caption
        {
            get { return Text; }
            set { Text = value; }
        }

        /// <summary>
        /// Whether the choice applies to the rest of the batch; the box shows only in batch processing.
        /// </summary>
        public bool ApplyForAll
        {
            get { return chbApplyForAll.Checked; }
            set { chbApplyForAll.Checked = value; }
        }

        public bool BatchProcessing
        {
            get { return _batchProcessing; }
            // The chained assignment gives the field and the box's visibility the same value.
            set { chbApplyForAll.Visible = _batchProcessing = value; }
        }

        public PublishingConfiguration Job
        {
            // SelectedIndex is -1 when nothing is selected, and that gives null.
            get { return cbJob.SelectedIndex < 0 ? null : _jobs[cbJob.SelectedIndex]; }
        }

        public PublishingRoute Route
        {
            get
            {
                var job = Job;
                if (job == null || cbTarget.SelectedIndex < 0) return null;
                // The cast to uint is safe because the line above has already returned when the
                // index is negative. For example, picking the second target gives 1.
                return new PublishingRoute(job.Name, job.DisplayName, job.TargetSystems[cbTarget.SelectedIndex].Name, (uint)cbTarget.SelectedIndex);
            }
        }

        private void cbJob_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing first keeps targets from earlier jobs from piling up in the box.
            cbTarget.Items.Clear();
            if (Job != null) cbTarget.Items.AddRange(Job.TargetSystems.Select(t => (object)(t.Name ?? t.ToString())).ToArray());
            if (cbTarget.Items.Count > 0) cbTarget.SelectedIndex = 0;
            // A job with no targets leaves the target index at -1, so Route is null and OK stays
            // disabled.
            btnOK.Enabled = Route != null;
        }

        private void cbTarget_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnOK.Enabled = Route != null;
        }

        private void InitializeComponent()
        {
            lblVault = new Label { Location = new Point(12, 12), Size = new Size(360, 15) };
            lblJob = new Label { Text = "Job:", Location = new Point(12, 40), Size = new Size(80, 15) };
            cbJob = new ComboBox { Name = "cbJob", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(100, 37), Size = new Size(272, 21) };
            lblTarget = new Label { Text = "Target:", Location = new Point(12, 70), Size = new Size(80, 15) };
            cbTarget = new ComboBox { Name = "cbTarget", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(100, 67), Size = new Size(272, 21) };
            chbApplyForAll = new CheckBox { Name = "chbApplyForAll", Text = "Apply to all documents of the batch", Location = new Point(12, 100), Size = new Size(360, 18) };
            btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Enabled = false, Location = new Point(216, 130), Size = new Size(75, 23) };
            btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(297, 130), Size = new Size(75, 23) };
            cbJob.SelectedIndexChanged += cbJob_SelectedIndexChanged;
            cbTarget.SelectedIndexChanged += cbTarget_SelectedIndexChanged;
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(384, 165);
            Controls.AddRange(new Control[] { lblVault, lblJob, cbJob, lblTarget, cbTarget, chbApplyForAll, btnOK, btnCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "OpenJobDialog";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
