/*
 * Polls the publishing server once a second for the work item logs of one job execution and closes
 * the dialog with OK once no item is pending. Cancel closes it with Cancel. A failed poll stops
 * the timer and leaves the error text on the label, so from then on only Cancel closes the dialog.
 */
namespace FenveTor.Publisher.MeridianUI.Integration
{
    using System;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    using FenveTor.EnterpriseService.Client;
    using FenveTor.EnterpriseService.Contracts.DataContracts.Notifications;

    /// <summary>
    /// Waits, modal, until every item of a job execution on the publishing server has ended; the
    /// user can stop waiting with Cancel.
    /// </summary>
    public class ProgressForm : Form
    {
        private readonly ServiceHelper _services;
        private readonly string _executionID;
        private Label lblStatus;
        private ProgressBar pbWait;
        private Button btnCancel;
        private Timer tmPoll;

        public ProgressForm(ServiceHelper services, string executionID)
        {
            // The timer is enabled inside this call, before the fields below are set; its ticks
            // come through the message loop, so the first poll runs only after the constructor
            // returns.
            InitializeComponent();
            _services = services;
            _executionID = executionID;
        }

        private void tmPoll_Tick(object sender, EventArgs e)
        {
            try
            {
                var statistics = _services.ConfigurationService.GetWorkItemLogs(_executionID);
                // No log yet gives -1 and the waiting text. An empty item list counts as 0 pending
                // and closes at once. With 5 items, 2 pending, the label shows "3 of 5 items
                // done."
                var pending = statistics == null ? -1 : statistics.Items.Count(i => i.State == WorkItemStatus.Pending);
                lblStatus.Text = pending < 0 ? "Waiting for the job to start..." : string.Format("{0} of {1} items done.", statistics.Items.Count - pending, statistics.Items.Count);
                if (pending == 0)
                {
                    tmPoll.Stop();
                    DialogResult = DialogResult.OK;
                }
            }
            catch (Exception exception)
            {
                tmPoll.Stop();
                lblStatus.Text = exception.Message;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tmPoll.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            lblStatus = new Label { Text = "Waiting for the job to start...", Location = new Point(12, 12), Size = new Size(320, 15) };
            pbWait = new ProgressBar { Style = ProgressBarStyle.Marquee, Location = new Point(12, 34), Size = new Size(320, 18) };
            btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(257, 62), Size = new Size(75, 23) };
            tmPoll = new Timer { Interval = 1000, Enabled = true };
            tmPoll.Tick += tmPoll_Tick;
            CancelButton = btnCancel;
            ClientSize = new Size(344, 95);
            Controls.AddRange(new Control[] { lblStatus, pbWait, btnCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "ProgressForm";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "Master Management";
        }
    }
}
