/*
 * A settings page shows three combo boxes: two navigation views and a document type for tag sync
 * reports. It moves their values between the page and an EnvironmentSet held by a presenter. The
 * page host raises DataInitialize, Shown and DataRelease, which call into the presenter. At
 * initialization the presenter is asked to set up each combo box from the set's current value.
 * When the presenter raises SetUpdating, UpdateSet writes the selected Ids back into a set.
 * Initialization, release and update catch exceptions and report them in a message box instead of
 * passing them to the host.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.InnoCielo.Meridian.Design;

namespace FenveTor.AssetManagement.UI.Settings.Environment
{

    /// <summary>
    /// User interface form.
    /// </summary>
    [ComVisible(false)]
    public partial class UserInterfaceForm : BCExtensionPageControl, IForm<EnvironmentSet>
    {
        /// <summary>
        /// Presenter that holds the EnvironmentSet. It is assigned once in the constructor and is
        /// never null afterwards, because a null argument throws.
        /// </summary>
        private IEnvironmentFormPresenter presenter;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="presenter">Presenter.</param>
        /// <exception cref="System.ArgumentNullException"></exception>
        public UserInterfaceForm(IEnvironmentFormPresenter presenter)
            : base()
        {
            // Controls are built before the null check, so the combo boxes already exist by the
            // time the presenter is wired up.
            InitializeComponent();
            if (presenter == null)
            {
                throw new ArgumentNullException("presenter", "Presenter is not installed.");
            }
            this.presenter = presenter;
            // UpdateSet is an explicit interface member, hence the cast to IForm<EnvironmentSet>
            // to reach it. From here on the presenter can make the form copy combo values into a
            // set.
            this.presenter.SetUpdating += new SetUpdatingEventHandler<EnvironmentSet>(((IForm<EnvironmentSet>)this).UpdateSet);

        }


        /// <summary>
        /// Changes the read-only property.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserInterfaceForm_ReadOnlyChanged(object sender, EventArgs e)
        {
            // Disabling the page greys out every child combo box at once, so read-only mode needs
            // no per-control handling.
            this.Enabled = !this.ReadOnly;
        }

        /// <summary>
        /// Data initialization.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserInterfaceForm_DataInitialize(object sender, InitializeEventArgs e)
        {
            try
            {
                // Initialize runs first because Set is read right after it. A null tagSet,
                // documentSet or otherSet passes null as the current selection.
                this.presenter.Initialize(this);
                var set = this.presenter.Set;
                this.presenter.SetNavigationViewSelector(this.tagTemplateViewComboBox, set.tagSet != null ? set.tagSet.templateView : null);
                this.presenter.SetNavigationViewSelector(this.documentTemplateViewComboBox, set.documentSet != null ? set.documentSet.templateView : null);
                this.presenter.SetDocumentTypeSelector(this.tagSyncReportsDocTypeComboBox, set.otherSet!=null? set.otherSet.tagSyncReportDocumentType: null, true);
            }
            catch (Exception ex)
            {
                // A failure part-way leaves the later combo boxes unset. The error is shown and
                // the page stays open.
                MessageBox.Show(
                      ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.UserInterfaceForm_ErrorMsg_DataInitializeFailed, ex),
                      AssetManagement_UI_Settings.UserInterfaceForm_MsgBoxTitle,
                      MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Shows page.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserInterfaceForm_Shown(object sender, PageShowEventArgs e)
        {
            var messages = this.presenter.SetLoadingMessages;
            // The warning appears only when there are messages; null or an empty array shows
            // nothing.
            if (messages != null && messages.Length > 0)
            {
                var builder = new StringBuilder(AssetManagement_UI_Settings.UserInterfaceForm_WarningMsg_SettingsLoadingFailed);
                foreach (var m in messages)
                {
                    // AppendLine adds a line break after each message, so the first message
                    // follows the header text directly.
                    builder.AppendLine(m);
                }
                MessageBox.Show(
                    builder.ToString(),
                    AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Data releasing.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserInterfaceForm_DataRelease(object sender, EventArgs e)
        {
            try
            {
                // Release errors are shown in a message box rather than passed to the host, as in
                // initialization.
                this.presenter.Release(this);
            }
            catch (Exception ex)
            {
                MessageBox.Show(
                      ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.UserInterfaceForm_ErrorMsg_DataReleasingFailed, ex),
                      AssetManagement_UI_Settings.UserInterfaceForm_MsgBoxTitle,
                      MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Data validating.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserInterfaceForm_DataValidating(object sender, PageDataValidateEventArgs e)
        {

        }

        /// <summary>
        /// Data validated.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserInterfaceForm_DataValidated(object sender, EventArgs e)
        {

        }

        private IdT GetUpdatedValue<IdT>(ComboBox comboBox)
            where IdT : MeridianObjectId
        {
            // The as-cast yields null both when nothing is selected and when the item's Id type
            // differs from IdT. An Empty item returns its null Id, so choosing the blank entry
            // clears the setting.
            var item = comboBox.SelectedItem as DisplayableItem<IdT>;
            if (item != null)
            {
                return item.Id;
            }
            return null;
        }

        #region IForm

        /// <summary>
        /// Sets updated value to set object.
        /// </summary>
        /// <param name="set"></param>
        void IForm<EnvironmentSet>.UpdateSet(EnvironmentSet set)
        {
            try
            {
                // A null set is ignored.
                if (set != null)
                {
                    // Missing sub-sets are created before assignment, so after a successful call
                    // tagSet, documentSet and otherSet are all non-null.
                    if (set.tagSet == null) set.tagSet = new TagSet();
                    set.tagSet.templateView = GetUpdatedValue<MeridianNavigationViewDisplayId>(this.tagTemplateViewComboBox);
                    if (set.documentSet == null) set.documentSet = new DocumentSet();
                    set.documentSet.templateView = GetUpdatedValue<MeridianNavigationViewDisplayId>(this.documentTemplateViewComboBox);
                    if (set.otherSet == null) set.otherSet = new OtherSet();
                    // The document type is read as MeridianDocumentTypeId while the views use
                    // MeridianNavigationViewDisplayId. If a box holds items of another Id type,
                    // the read returns null and the stored value is cleared.
                    set.otherSet.tagSyncReportDocumentType = GetUpdatedValue<MeridianDocumentTypeId>(this.tagSyncReportsDocTypeComboBox);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(
                    ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.UserInterfaceForm_ErrorMsg_SetUpdatingFailed, ex),
                    AssetManagement_UI_Settings.UserInterfaceForm_MsgBoxTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion
    }
}
