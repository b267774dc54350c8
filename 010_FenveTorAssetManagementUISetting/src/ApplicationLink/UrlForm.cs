/*
 * Lets a user edit a URL template containing bracketed placeholders for user name, password,
 * application, site id and tag, and previews the URL with the values typed into five text boxes
 * put in their place. A change to the template or to any value box raises TextChanged, which runs
 * Compile. ProcessPlaceholder collects the match spans for each placeholder, and the spans are
 * then applied from the end of the string backwards into the read-only preview box. Buttons insert
 * a placeholder at the template's caret, and the Open button hands the preview to the shell. The
 * caller reads the unsubstituted template back through Url.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
    public class UrlForm : Form
    {
        /// <summary>
        /// One pending substitution: the span of the raw URL at start with the given length, and
        /// the text that replaces it.
        /// </summary>
        private struct Replacement
        {
            public Replacement(int start, int length, string text)
            {
                this.start = start;
                this.length = length;
                this.text = text;
            }

            public int start;
            public int length;
            public string text;
        }

        /// <summary>
        /// A null or empty url leaves the template box with its designer text. A non-empty one is
        /// assigned after InitializeComponent has wired TextChanged, so the preview is computed at
        /// once.
        /// </summary>
        public UrlForm(string url)
        {
            InitializeComponent();

            if (!string.IsNullOrEmpty(url))
                this.urlTextBox.Text = url;
        }

        /// <summary>
        /// Returns the raw template with its placeholders, not the substituted preview.
        /// </summary>
        public string Url
        {
            get { return this.urlTextBox.Text; }
        }

        #region Event Listeners

        private void somethingTextChanged(object sender, EventArgs e)
        {
            this.Compile();
        }

        /// <summary>
        /// All matches are found against the unchanged source first, so every recorded index refers
        /// to the original string.
        /// </summary>
        private void Compile()
        {
            var replacementList = new List<Replacement>();
            var sourceString = this.Url;

            this.ProcessPlaceholder(sourceString, userNamePlaceholder, userNameTextBox, replacementList);
            this.ProcessPlaceholder(sourceString, passwordPlaceholder, passwordTextBox, replacementList);
            this.ProcessPlaceholder(sourceString, applicationPlaceholder, applicationTextBox, replacementList);
            this.ProcessPlaceholder(sourceString, siteIdPlaceholder, siteIdTextBox, replacementList);
            this.ProcessPlaceholder(sourceString, tagPlaceholder, tagTextBox, replacementList);

            // Sorting by start, descending, applies later spans first, so earlier indices stay
            // valid when the new text has a different length. For example, take 'a[TAG]b[SITEID]'
            // with tag 'x' and site '42': [SITEID] at index 7 is replaced first, giving
            // 'a[TAG]b42', and then [TAG] at index 1 gives 'axb42'.
            replacementList.Sort((p1, p2) => p2.start - p1.start);

            foreach (var item in replacementList)
            {
                sourceString = sourceString.Remove(item.start, item.length);
                sourceString = sourceString.Insert(item.start, item.text);
            }

            this.realUrlTextBox.Text = sourceString;
        }

        private void ProcessPlaceholder(string sourceString, string placeholder, TextBox replacementSource, List<Replacement> replacementList)
        {
            // With an empty template the box is unbolded and nothing is matched. Otherwise the box
            // is bolded only when Contains, which compares by exact case, finds the placeholder.
            if (string.IsNullOrEmpty(sourceString))
            {
                replacementSource.Font = new Font(replacementSource.Font, replacementSource.Font.Style & ~FontStyle.Bold);
                return;
            }
            else
                replacementSource.Font = new Font(replacementSource.Font, sourceString.Contains(placeholder) ? replacementSource.Font.Style | FontStyle.Bold : replacementSource.Font.Style & ~FontStyle.Bold);

            var startIdx = 0;

            // Matching ignores case and resumes after each hit, so every non-overlapping
            // occurrence adds one entry; '[TAG]/[tag]' yields spans at 0 and 6.
            while (startIdx < sourceString.Length)
            {
                var idx = sourceString.IndexOf(placeholder, startIdx, StringComparison.OrdinalIgnoreCase);

                if (idx < 0)
                    break;

                replacementList.Add(new Replacement(idx, placeholder.Length, replacementSource.Text));

                startIdx = idx + placeholder.Length;
            }
        }

        /// <summary>
        /// Hands the preview text to the shell, which opens it with the system's handler for that
        /// kind of address. Any exception is shown as a warning message box instead of propagating.
        /// </summary>
        private void TryToOpenUrl()
        {
            try
            {
                var psi = new ProcessStartInfo
                {
                    UseShellExecute = true,
                    FileName = this.realUrlTextBox.Text
                };

                new Process { StartInfo = psi }.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format(AssetManagement_UI_Settings.ApplicationLinkForm_ErrorMsg_OpenUrlFailed, ex.Message), AssetManagement_UI_Settings.ApplicationLinkForm_MsgTitle_OpenUrl, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        #endregion

        #region Event Handlers

        private void openButton_Click(object sender, EventArgs e)
        {
            this.TryToOpenUrl();
        }

        /// <summary>
        /// Assigning SelectedText replaces the current selection or inserts at the caret. The
        /// resulting TextChanged then recompiles the preview; the other placeholder buttons work
        /// the same way.
        /// </summary>
        private void userNameButton_Click(object sender, EventArgs e)
        {
             this.urlTextBox.SelectedText = userNamePlaceholder;
        }

        private void passwordButton_Click(object sender, EventArgs e)
        {
            this.urlTextBox.SelectedText = passwordPlaceholder;
        }

        private void applicationButton_Click(object sender, EventArgs e)
        {
            this.urlTextBox.SelectedText = applicationPlaceholder;
        }

        private void siteIdButton_Click(object sender, EventArgs e)
        {
            this.urlTextBox.SelectedText = siteIdPlaceholder;
        }

        private void tagButton_Click(object sender, EventArgs e)
        {
            this.urlTextBox.SelectedText = tagPlaceholder;
        }
        #endregion

        #region Windows Form Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UrlForm));
            this.splitContainer1 = new SplitContainer();
            this.urlTextBox = new TextBox();
            this.realUrlTextBox = new TextBox();
            this.btnCancel = new Button();
            this.okButton = new Button();
            this.userNameLabel = new Label();
            this.userNameTextBox = new TextBox();
            this.passwordLabel = new Label();
            this.passwordTextBox = new TextBox();
            this.applicationLabel = new Label();
            this.applicationTextBox = new TextBox();
            this.siteIdLabel = new Label();
            this.siteIdTextBox = new TextBox();
            this.tagLabel = new Label();
            this.tagTextBox = new TextBox();
            this.userNameButton = new Button();
            this.passwordButton = new Button();
            this.applicationButton = new Button();
            this.siteIdButton = new Button();
            this.tagButton = new Button();
            this.groupBox1 = new GroupBox();
            this.openButton = new Button();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.urlTextBox);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.realUrlTextBox);
            // 
            // urlTextBox
            // 
            resources.ApplyResources(this.urlTextBox, "urlTextBox");
            this.urlTextBox.Name = "urlTextBox";
            this.urlTextBox.TextChanged += new EventHandler(this.somethingTextChanged);
            // 
            // realUrlTextBox
            // 
            this.realUrlTextBox.BackColor = SystemColors.ButtonHighlight;
            resources.ApplyResources(this.realUrlTextBox, "realUrlTextBox");
            this.realUrlTextBox.Name = "realUrlTextBox";
            this.realUrlTextBox.ReadOnly = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // okButton
            // 
            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.DialogResult = DialogResult.OK;
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            // 
            // userNameLabel
            // 
            resources.ApplyResources(this.userNameLabel, "userNameLabel");
            this.userNameLabel.FlatStyle = FlatStyle.System;
            this.userNameLabel.Name = "userNameLabel";
            // 
            // userNameTextBox
            // 
            resources.ApplyResources(this.userNameTextBox, "userNameTextBox");
            this.userNameTextBox.Name = "userNameTextBox";
            this.userNameTextBox.TextChanged += new EventHandler(this.somethingTextChanged);
            // 
            // passwordLabel
            // 
            resources.ApplyResources(this.passwordLabel, "passwordLabel");
            this.passwordLabel.FlatStyle = FlatStyle.System;
            this.passwordLabel.Name = "passwordLabel";
            // 
            // passwordTextBox
            // 
            resources.ApplyResources(this.passwordTextBox, "passwordTextBox");
            this.passwordTextBox.Name = "passwordTextBox";
            this.passwordTextBox.TextChanged += new EventHandler(this.somethingTextChanged);
            // 
            // applicationLabel
            // 
            resources.ApplyResources(this.applicationLabel, "applicationLabel");
            this.applicationLabel.FlatStyle = FlatStyle.System;
            this.applicationLabel.Name = "applicationLabel";
            // 
            // applicationTextBox
            // 
            resources.ApplyResources(this.applicationTextBox, "applicationTextBox");
            this.applicationTextBox.Name = "applicationTextBox";
            this.applicationTextBox.TextChanged += new EventHandler(this.somethingTextChanged);
            // 
            // siteIdLabel
            // 
            resources.ApplyResources(this.siteIdLabel, "siteIdLabel");
            this.siteIdLabel.FlatStyle = FlatStyle.System;
            this.siteIdLabel.Name = "siteIdLabel";
            // 
            // siteIdTextBox
            // 
            resources.ApplyResources(this.siteIdTextBox, "siteIdTextBox");
            this.siteIdTextBox.Name = "siteIdTextBox";
            this.siteIdTextBox.TextChanged += new EventHandler(this.somethingTextChanged);
            // 
            // tagLabel
            // 
            resources.ApplyResources(this.tagLabel, "tagLabel");
            this.tagLabel.FlatStyle = FlatStyle.System;
            this.tagLabel.Name = "tagLabel";
            // 
            // tagTextBox
            // 
            resources.ApplyResources(this.tagTextBox, "tagTextBox");
            this.tagTextBox.Name = "tagTextBox";
            this.tagTextBox.TextChanged += new EventHandler(this.somethingTextChanged);
            // 
            // userNameButton
            // 
            resources.ApplyResources(this.userNameButton, "userNameButton");
            this.userNameButton.Name = "userNameButton";
            this.userNameButton.UseVisualStyleBackColor = true;
            this.userNameButton.Click += new EventHandler(this.userNameButton_Click);
            // 
            // passwordButton
            // 
            resources.ApplyResources(this.passwordButton, "passwordButton");
            this.passwordButton.Name = "passwordButton";
            this.passwordButton.UseVisualStyleBackColor = true;
            this.passwordButton.Click += new EventHandler(this.passwordButton_Click);
            // 
            // applicationButton
            // 
            resources.ApplyResources(this.applicationButton, "applicationButton");
            this.applicationButton.Name = "applicationButton";
            this.applicationButton.UseVisualStyleBackColor = true;
            this.applicationButton.Click += new EventHandler(this.applicationButton_Click);
            // 
            // siteIdButton
            // 
            resources.ApplyResources(this.siteIdButton, "siteIdButton");
            this.siteIdButton.Name = "siteIdButton";
            this.siteIdButton.UseVisualStyleBackColor = true;
            this.siteIdButton.Click += new EventHandler(this.siteIdButton_Click);
            // 
            // tagButton
            // 
            resources.ApplyResources(this.tagButton, "tagButton");
            this.tagButton.Name = "tagButton";
            this.tagButton.UseVisualStyleBackColor = true;
            this.tagButton.Click += new EventHandler(this.tagButton_Click);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.tagButton);
            this.groupBox1.Controls.Add(this.siteIdButton);
            this.groupBox1.Controls.Add(this.applicationButton);
            this.groupBox1.Controls.Add(this.passwordButton);
            this.groupBox1.Controls.Add(this.userNameButton);
            this.groupBox1.Controls.Add(this.tagTextBox);
            this.groupBox1.Controls.Add(this.tagLabel);
            this.groupBox1.Controls.Add(this.siteIdTextBox);
            this.groupBox1.Controls.Add(this.siteIdLabel);
            this.groupBox1.Controls.Add(this.applicationTextBox);
            this.groupBox1.Controls.Add(this.applicationLabel);
            this.groupBox1.Controls.Add(this.passwordTextBox);
            this.groupBox1.Controls.Add(this.passwordLabel);
            this.groupBox1.Controls.Add(this.userNameTextBox);
            this.groupBox1.Controls.Add(this.userNameLabel);
            this.groupBox1.FlatStyle = FlatStyle.System;
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // openButton
            // 
            resources.ApplyResources(this.openButton, "openButton");
            this.openButton.Name = "openButton";
            this.openButton.UseVisualStyleBackColor = true;
            this.openButton.Click += new EventHandler(this.openButton_Click);
            // 
            // UrlForm
            // 
            this.AcceptButton = this.okButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.openButton);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UrlForm";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        #region Constants

        /// <summary>
        /// Placeholder tokens that the buttons insert verbatim and that are matched in the template
        /// ignoring case.
        /// </summary>
        private static string userNamePlaceholder = "[USERNAME]";
        private static string passwordPlaceholder = "[PASSWORD]";
        private static string applicationPlaceholder = "[APPLICATION]";
        private static string siteIdPlaceholder = "[SITEID]";
        private static string tagPlaceholder = "[TAG]";

        #endregion

        #region Controls
        private SplitContainer splitContainer1;
        private TextBox urlTextBox;
        private Button btnCancel;
        private Button okButton;
        private Label userNameLabel;
        private TextBox userNameTextBox;
        private Label passwordLabel;
        private TextBox passwordTextBox;
        private Label applicationLabel;
        private TextBox applicationTextBox;
        private Label siteIdLabel;
        private TextBox siteIdTextBox;
        private Label tagLabel;
        private TextBox tagTextBox;
        /// <summary>
        /// Read-only box holding the substituted URL; its text is what the Open button launches.
        /// </summary>
        private TextBox realUrlTextBox;
        private Button userNameButton;
        private Button passwordButton;
        private Button applicationButton;
        private Button siteIdButton;
        private Button tagButton;
        private GroupBox groupBox1;
        private Button openButton;
        private IContainer components;
        #endregion
    }
}
