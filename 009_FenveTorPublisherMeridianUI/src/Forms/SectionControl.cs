using System;
using System.ComponentModel;
using System.Windows.Forms;
using FenveTor.Publisher.MeridianAPI;

namespace FenveTor.Publisher.MeridianUI.Forms
{
    /// <summary>
    /// Represents a particular section of an integration's configuration page in Meridian.
    /// </summary>
    /// <remarks>
    /// The <see cref="SectionControl"/> may contain several child controls for displaying and
    /// storing the actual configuration values. The sections themselves can be hosted within
    /// the <see cref="ConfigurationPage"/> control.
    /// </remarks>
    public class SectionControl : UserControl
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SectionControl" /> class.
        /// </summary>
        public SectionControl()
        {
            // Runs before the null check in the other constructor, because that constructor chains
            // to this one.
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SectionControl" /> class.
        /// </summary>
        /// <param name="configurationPage">The parent <see cref="ConfigurationPage"/> control in which this control is hosted.</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="configurationPage"/> is <c>null</c> (<c>Nothing</c> in VB).</exception>
        public SectionControl(ConfigurationPage configurationPage) : this()
        {
            // A hosted section cannot work without its page. The parameterless constructor, which
            // the designer uses, leaves ConfigurationPage null.
            if (configurationPage == null)
            {
                throw new ArgumentNullException("configurationPage");
            }
            // Set only here. The setter is private, so the page cannot change after the section is
            // built.
            ConfigurationPage = configurationPage;
        }

        /// <summary>
        /// Gets or sets the name of the configuration page section.
        /// </summary>
        [Category("BCPublisher.MeridianUI")]
        [Description("Indicates the display name of the panel.")]
        public string Title { get; set; }

        /// <summary>
        /// Gets the parent configuration page instance.
        /// </summary>
        /// <remarks>
        /// The parent configuration page is instantiated by the Meridian engine.
        /// </remarks>
        /// <value>
        /// The parent <see cref="ConfigurationPage"/> control in which the current instance is hosted.
        /// </value>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public ConfigurationPage ConfigurationPage { get; private set; }

        /// <summary>
        /// Initilizes the controls used to display the actual user data. This is done by using
        /// the Initialize event, which will be called when loading the page.
        /// </summary>
        /// <remarks>
        /// This method will be called when the configuration page is initializing.
        /// The main function of the <see cref="SectionControl"/> is to represent
        /// the values of the persistent storage in Meridian using both display as well
        /// as default handling.
        /// </remarks>
        public virtual void DataInitialize() {}

        /// <summary>
        /// Validates the user provided data prior to the actual update of the section data
        /// on the object instance. This is done using the <see cref="ConfigurationPage.Validating"/>
        /// event which will be called on closing the section.
        /// </summary>
        /// <remarks>
        /// Before updating any values in the settings instance, the developer should check if the
        /// parent configuration page has invoked this method or not. The value obtained from the
        /// <see cref="ConfigurationPage.PageAction"/> property will change when a validation has been
        /// issued. Consequently, the update method will be invoked and the page's action value will
        /// be reset to <see cref="ConfigurationPageAction.None"/>.
        /// </remarks>
        public virtual void DataValidating() {}

        /// <summary>
        /// Indicates the the data has been validated and will be stored.
        /// The developer should use this method to update any internal
        /// data stores or to set public properties.
        /// </summary>
        /// <remarks>
        /// This method will be called for all the section controls
        /// when the configuration page is validating.
        /// The developer should store any values provided by the interface
        /// (including the text fields, combo boxes etc.) in the settings.
        /// The <see cref="ConfigurationPage.OnExit">exit</see> events will be
        /// triggered when the form returns, after the settings are already stored.
        /// </remarks>
        public virtual void DataValidated() {}

        #region Windows Form Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is null unless the designer added components that need disposing.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            // 
            // SectionControl
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Control;
            Name = "SectionControl";
            ResumeLayout(false);
        }
        #endregion

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components = null;
        #endregion
    }
}
