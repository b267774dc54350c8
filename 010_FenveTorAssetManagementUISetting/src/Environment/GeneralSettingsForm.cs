/*
 * Shows the environment settings in WinForms selectors and writes the user's choices back into an
 * `EnvironmentSet`, with the presenter doing the loading, validating and saving. The constructor
 * hooks `UpdateSet` to the presenter's `SetUpdating` event, so the presenter can pull control
 * values into a set whenever it needs them. `DataInitialize` has the presenter fill each selector
 * from `presenter.Set`. `Shown` reports any loading problems. `DataValidating` lets the user
 * confirm saving despite validation errors or loading problems, and `DataValidated` calls
 * `presenter.Apply`. Each handler catches its own exceptions and shows them in a message box
 * instead of passing them to the host page.
 */
using System;
using System.Text;
using System.Windows.Forms;

using log4net;

using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;

using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;

namespace FenveTor.AssetManagement.UI.Settings.Environment
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public partial class GeneralSettingsForm : BCExtensionPageControl, IForm<EnvironmentSet>
    {
        #region private interface

        private static readonly ILog logger = LogManager.GetLogger(typeof(GeneralSettingsForm));

        /// <summary>
        /// Set once in the constructor and never null afterwards; every page event handler
        /// delegates its work to it.
        /// </summary>
        private IEnvironmentFormPresenter presenter;

        /// <summary>
        /// Returns the `Id` of the selected `DisplayableItem&lt;IdT&gt;`, or `default(IdT)` when
        /// nothing is selected or the selected item is of another type, so such a box clears the
        /// setting instead of keeping the old value.
        /// </summary>
        private IdT GetUpdatedValue<IdT>(ComboBox comboBox) where IdT : MeridianObjectId
        {
            IdT result = default(IdT);
            if (comboBox.SelectedItem is DisplayableItem<IdT>)
            { result = (comboBox.SelectedItem as DisplayableItem<IdT>).Id; }
            return result;
        }

        /// <summary>
        /// Tri-state reading of a combo box: the result is null when nothing of type
        /// `DisplayableItem&lt;bool?&gt;` is selected, and also when the selected item's own `Id`
        /// is null.
        /// </summary>
        private bool? GetUpdatedValue(ComboBox comboBox)
        {
            bool? result = null;
            if (comboBox.SelectedItem is DisplayableItem<bool?>)
            { result = (comboBox.SelectedItem as DisplayableItem<bool?>).Id; }
            return result;
        }

        /// <summary>
        /// Maps Checked to true and Unchecked to false, while Indeterminate gives null, so a
        /// three-state check box can leave the setting unset.
        /// </summary>
        private bool? GetUpdatedValue(CheckBox checkBox)
        {
            bool? result = null;
            if (checkBox.CheckState != CheckState.Indeterminate)
            { result = (checkBox.CheckState == CheckState.Checked); }
            return result;
        }

        /// <summary>
        /// Returns the text unchanged: no trimming, and an empty box yields an empty string, not
        /// null.
        /// </summary>
        private string GetUpdatedValue(TextBox textBox)
        {
            return textBox.Text;
        }

        #endregion

        #region constructors

        /// <summary>
        /// `InitializeComponent` runs before the null check, so the controls exist even when
        /// construction then fails with `ArgumentNullException`.
        /// </summary>
        public GeneralSettingsForm(IEnvironmentFormPresenter presenter)
        {
            // The InitializeComponent() call is required for Windows Forms designer support.
            InitializeComponent();

            if (presenter == null)
            { throw new ArgumentNullException("presenter", "Presenter is not installed."); }

            this.presenter = presenter;
            // The cast is needed because `UpdateSet` is implemented explicitly and cannot be named
            // through `this` alone.
            this.presenter.SetUpdating += new SetUpdatingEventHandler<EnvironmentSet>(((IForm<EnvironmentSet>)this).UpdateSet);
        }

        #endregion

        #region private implementation

        private void SettingsForm_ReadOnlyChanged(object sender, EventArgs e)
        {
            // Disabling the page also disables every child control, so a read-only page accepts no
            // edits.
            this.Enabled = !this.ReadOnly;
        }

        private void GeneralSettingsForm_DataInitialize(object sender, InitializeEventArgs e)
        {
            try
            {
                // Must run before `presenter.Set` is read below. A missing section (for example
                // `tagSet` null) passes null through `?.`, so its selectors start without a value,
                // and the text box gets an empty string.
                presenter.Initialize(this);

                EnvironmentSet set = presenter.Set;

                //initialize tag controlss
                presenter.SetDocumentTypeSelector(tagDocumentTypeComboBox, set.tagSet?.documentType, true);
                presenter.SetPropertySelector(tagIdPropertyComboBox, set.tagSet?.idProperty, true);
                presenter.SetPropertySelector(tagDescriptionPropertyComboBox, set.tagSet?.descriptionProperty, true);
                presenter.SetPropertySelector(tagApplicationPropertyComboBox, set.tagSet?.applicationProperty, true);
                presenter.SetPropertySelector(tagObjectIndicationProperty, set.tagSet?.objectIndicationProperty, true);
                presenter.SetSearchScopeSelector(tagGlobalSearchScopeComboBox, set.tagSet?.globalSearchScope, false);
                presenter.SetSelectableNewObjectsFolderSelector(selectableNewObjectsFolderCheckBox, set.tagSet?.newTagsFolderIsSelectable, false);

                //initialize document controlss
                presenter.SetDocumentTypeSelector(refPlaceholderDocumentTypeComboBox, set.documentSet?.refPlaceholderDocumentType, true);
                presenter.SetPropertySelector(documentIdPropertyComboBox, set.documentSet?.idProperty, true);
                presenter.SetPropertySelector(documentDescriptionPropertyComboBox, set.documentSet?.descriptionProperty, true);
                presenter.SetPropertySelector(documentDescription2PropertyComboBox, set.documentSet?.description2Property, true);
                presenter.SetSearchScopeSelector(documentGlobalSearchScopeComboBox, set.documentSet?.globalSearchScope, false);

                //initialize reference controlss
                presenter.SetReferenceTypeSelector(referenceReferenceTypeComboBox, set.referenceSet?.referenceType, true);
                presenter.SetReferenceDirectionSelector(referenceIncomingRefenceForDocumentComboBox, set.referenceSet?.refenceIsIncomingForDocument, false);
                presenter.SetTag2TagReferencesVisibilitySelector(referenceTag2TagReferencesVisibilityCheckBox, set.referenceSet?.tag2TagReferencesAreVisible, false);

                //initialize other controlss
                presenter.SetPropertySelector(otherStatusMaintenancePropertyComboBox, set.otherSet?.statusMaintenanceProperty, true);

                //initialize textsearch controlss
                presenter.SetTextBox(textsearchRegularExpressionTextBox, set.textsearchSet != null ? set.textsearchSet.regularexpression : "");
            }
            catch (Exception ex)
            {
                // The error is shown but not rethrown; selectors filled before the failure keep
                // their values.
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.GeneralSettingsForm_ErrorMsg_DataInitializationFailed, ex), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void GeneralSettingsForm_Shown(object sender, PageShowEventArgs e)
        {
            // Warnings the presenter collected while loading; the header text is followed by one
            // line per message, and nothing is shown when the array is null or empty.
            string[] loadingMessages = presenter.SetLoadingMessages;
            if (loadingMessages != null && loadingMessages.Length > 0)
            {
                StringBuilder sb = new StringBuilder(AssetManagement_UI_Settings.GeneralSettingsForm_WarningMsg_SettingsLoadingFailed);
                foreach (string message in loadingMessages)
                { sb.AppendLine(message); }
                MessageBox.Show(sb.ToString(), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void GeneralSettingsForm_DataRelease(object sender, EventArgs e)
        {
            try
            { presenter.Release(this); }
            catch (Exception ex)
            { MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.GeneralSettingsForm_ErrorMsg_DataReleasingFailed, ex), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error); }
        }

        private void GeneralSettingsForm_DataValidating(object sender, PageDataValidateEventArgs e)
        {
            try
            {
                string[] messages = null;
                // `Validate` returns true for valid data, so `Cancel` starts as the inverse;
                // `messages` may come back null.
                e.Cancel = !presenter.Validate(this, out messages);

                if (e.Cancel)
                {
                    // Builds header, optional detail lines, a blank line, then the question
                    // whether to apply anyway.
                    StringBuilder sbError = new StringBuilder(AssetManagement_UI_Settings.GeneralSettingsForm_DataValidation_ErrorMsg);
                    if (messages != null && messages.Length > 0)
                    {
                        sbError.AppendLine();
                        foreach (string message in messages) { sbError.AppendLine(message); }
                    }
                    sbError.AppendLine();
                    sbError.AppendLine(AssetManagement_UI_Settings.GeneralSettingsForm_DataValidation_ApplyConfirmationRequest);

                    // Only OK lets the save go on despite the errors; closing the box or pressing
                    // Cancel keeps the page from saving.
                    e.Cancel = (DialogResult.OK != MessageBox.Show(sbError.ToString(), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning));

                    if (e.Cancel)
                    {
                        e.HandleError = true; //do not show annoying warning box
                        return;
                    }
                }

                // Reached both for valid data and for invalid data the user chose to apply, so
                // loading problems are always checked before saving.
                if (!e.Cancel)
                {
                    string[] loadingMessages = presenter.SetLoadingMessages;
                    if (loadingMessages != null && loadingMessages.Length > 0)
                    {
                        // Loading warnings mean the data being validated may not match what is
                        // stored, so the user must confirm a second time.
                        StringBuilder sb = new StringBuilder(AssetManagement_UI_Settings.GeneralSettingsForm_WarningMsg_ValidatingDataCorruptedDuringLoading);
                        foreach (string message in loadingMessages)
                        { sb.AppendLine(message); }
                        e.Cancel = (DialogResult.OK != MessageBox.Show(sb.ToString(), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning));

                        if (e.Cancel)
                        {
                            e.HandleError = true; //do not show annoying warning box
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.GeneralSettingsForm_ErrorMsg_DataValidationFailed, ex), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Any exception during validation blocks the save and is reported only through the
                // message box above.
                e.Cancel = true;
                e.HandleError = true;
            }
        }

        private void GeneralSettingsForm_DataValidated(object sender, EventArgs e)
        {
            // Runs after validation; save failures are reported with the save-settings title
            // instead of the page title.
            try
            { presenter.Apply(this, true); }
            catch (Exception ex)
            { MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.GeneralSettingsForm_ErrorMsg_DataSavingFailed, ex), AssetManagement_UI_Settings.AllForm_MsgTitle_SaveSettings, MessageBoxButtons.OK, MessageBoxIcon.Error); }
        }

        #endregion

        #region interface implementation

        /// <summary>
        /// A null set is ignored. Otherwise each missing section is created first, so all five
        /// sections are non-null afterwards, and every field is overwritten from its control, even
        /// with null.
        /// </summary>
        void IForm<EnvironmentSet>.UpdateSet(EnvironmentSet set)
        {
            try
            {
                if (set != null)
                {
                    //process tag section
                    if (set.tagSet == null) { set.tagSet = new TagSet(); }
                    set.tagSet.documentType = GetUpdatedValue<MeridianDocumentTypeId>(tagDocumentTypeComboBox);
                    set.tagSet.idProperty = GetUpdatedValue<MeridianPropertyId>(tagIdPropertyComboBox);
                    set.tagSet.descriptionProperty = GetUpdatedValue<MeridianPropertyId>(tagDescriptionPropertyComboBox);
                    set.tagSet.applicationProperty = GetUpdatedValue<MeridianPropertyId>(tagApplicationPropertyComboBox);
                    set.tagSet.objectIndicationProperty = GetUpdatedValue<MeridianPropertyId>(tagObjectIndicationProperty);
                    set.tagSet.newTagsFolderIsSelectable = GetUpdatedValue(selectableNewObjectsFolderCheckBox);
                    set.tagSet.globalSearchScope = GetUpdatedValue(tagGlobalSearchScopeComboBox);

                    //process document section
                    if (set.documentSet == null) { set.documentSet = new DocumentSet(); }
                    set.documentSet.refPlaceholderDocumentType = GetUpdatedValue<MeridianDocumentTypeId>(refPlaceholderDocumentTypeComboBox);
                    set.documentSet.idProperty = GetUpdatedValue<MeridianPropertyId>(documentIdPropertyComboBox);
                    set.documentSet.descriptionProperty = GetUpdatedValue<MeridianPropertyId>(documentDescriptionPropertyComboBox);
                    set.documentSet.description2Property = GetUpdatedValue<MeridianPropertyId>(documentDescription2PropertyComboBox);
                    set.documentSet.globalSearchScope = GetUpdatedValue(documentGlobalSearchScopeComboBox);

                    //process reference section
                    //first, process reference type
                    if (set.referenceSet == null) { set.referenceSet = new ReferenceSet(); }
                    // The old type must be read before the field is replaced, so its flag can be
                    // cleared in the repository.
                    MeridianReferenceTypeId currentReferenceType = set.referenceSet.referenceType;
                    MeridianReferenceTypeId newReferenceType = GetUpdatedValue<MeridianReferenceTypeId>(referenceReferenceTypeComboBox);
                    // When both are null the repository is not touched. Example: current A, new B
                    // sets the AMM flag on B, clears it on A and stores B. Current A, new A sets
                    // the flag on A again, with no other change. Current A, new null only clears
                    // A's flag and stores null.
                    if (newReferenceType != null || currentReferenceType != null)
                    {
                        // The collection and each looked-up ref type are disposed by `using`;
                        // entries are found by the id cast to string.
                        using (BCCollection<BCDocRefType> docRefTypes = this.presenter.GetExtHost().Repository.Environment.DocRefTypes)
                        {
                            if (newReferenceType != null)
                            {
                                using (BCDocRefType docRefType = docRefTypes[(string)newReferenceType])
                                {
                                    // Bitwise OR adds the AMM flag while keeping the type's other
                                    // flags.
                                    docRefType.TypeOfRefType = docRefType.TypeOfRefType | DocRefTypeFlags.DocRefTypeAMM;
                                }
                            }
                            if (newReferenceType != currentReferenceType)
                            {
                                if (currentReferenceType != null)
                                {
                                    using (BCDocRefType docRefType = docRefTypes[(string)currentReferenceType])
                                    {
                                        // AND with the complement removes only the AMM flag.
                                        docRefType.TypeOfRefType = docRefType.TypeOfRefType & ~DocRefTypeFlags.DocRefTypeAMM;
                                    }
                                }
                                // Only assigned when the type changed; an unchanged type leaves
                                // the field as it was.
                                set.referenceSet.referenceType = newReferenceType;
                            }
                        }
                    }
                    //second, process all reference properties
                    set.referenceSet.refenceIsIncomingForDocument = GetUpdatedValue(referenceIncomingRefenceForDocumentComboBox);
                    // Null when the check box is Indeterminate.
                    set.referenceSet.tag2TagReferencesAreVisible = GetUpdatedValue(referenceTag2TagReferencesVisibilityCheckBox);

                    //process other section
                    if (set.otherSet == null) { set.otherSet = new OtherSet(); }
                    // An unselected box stores null.
                    set.otherSet.statusMaintenanceProperty = GetUpdatedValue<MeridianPropertyId>(otherStatusMaintenancePropertyComboBox);

                    //process text search section
                    if (set.textsearchSet == null) { set.textsearchSet = new TextSearchSet(); }
                    // The raw text is stored; nothing here checks that it is a valid regular
                    // expression.
                    set.textsearchSet.regularexpression = GetUpdatedValue(textsearchRegularExpressionTextBox);
                }
            }
            catch (Exception ex)
            {
                // Fields assigned before the failure keep their new values, and repository flag
                // changes already made stay in place.
                MessageBox.Show(ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.GeneralSettingsForm_ErrorMsg_SetUpdatingFailed, ex), AssetManagement_UI_Settings.GeneralSettingsForm_MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion
    }
}
