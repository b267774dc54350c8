/*
 * Backs the environment settings form: it loads the repository's property definitions, document
 * types, reference types and navigation views into lists and binds them to combo boxes and check
 * boxes, while a set editor holds the EnvironmentSet being edited. IPresenter.Initialize must run
 * first, because it stores the host and creates the LegacySetEditor that every later step uses.
 * The form's Initialize then loads the lists and the set once. Validate lets form subscribers copy
 * control values into the set before the editor checks it, and Apply writes a changed set, saves
 * metadata and resets the UI extension registrations. Both Release paths clear the lists and
 * dispose the editor, but only the form's Release first undoes unsaved edits.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using FenveTor.AssetManagement.Settings.Common;

using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.Settings.Environment.Implementation;

using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;

using FenveTor.AssetManagement.UI.WhereUsed;
using FenveTor.AssetManagement.UI.Tags;
using FenveTor.AssetManagement.UI.Tags4Tag;

namespace FenveTor.AssetManagement.UI.Settings.Environment
{
    /// <summary>
    /// Both interfaces are implemented explicitly, so their members are reachable only through
    /// interface references, and FormPresenter returns this same instance.
    /// </summary>
    class EnvironmentPresenter : IEnvironmentPresenter, IEnvironmentFormPresenter
    {
        #region Construction/destruction

        /// <summary>
        /// Set by IPresenter.Initialize and read by RefreshCollections, Apply and
        /// ResetUIExtensionAssignments; it is null before Initialize and after either Release.
        /// </summary>
        private FenveTor.InnoCielo.Meridian.Extensions.IBCExtensionHost host;

        /// <summary>
        /// Owned by this presenter: an existing editor is disposed before it is replaced and again
        /// on release, and while it is null the Set property yields an empty set.
        /// </summary>
        private IEnvironmentSetEditor setEditor;

        public EnvironmentPresenter()
        {
            try
            {
                // The lists are created once and later only cleared and refilled, never replaced;
                // the two bool lists are filled here and ClearCollections leaves them alone.
                PropertyDefs = new List<DisplayableItem<MeridianPropertyId>>();
                DocumentTypes = new List<DisplayableItem<MeridianDocumentTypeId>>();
                ReferenceTypes = new List<DisplayableItem<MeridianReferenceTypeId>>();
                NavigationViews = new List<DisplayableItem<MeridianNavigationViewDisplayId>>();
                SearchScopes = new List<DisplayableItem<bool?>>();
                FillSearchScopes();
                ReferenceDirections = new List<DisplayableItem<bool?>>();
                FillReferenceDirections();
            }
            catch (Exception ex)
            {
                // Any construction failure is rethrown as a PresenterException that keeps the
                // original exception as its inner one.
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotCreateObject, ex);
            }
        }

        /// <summary>
        /// Disposes the editor if neither Release method did so before the object was collected.
        /// </summary>
        ~EnvironmentPresenter()
        {
            if (setEditor != null)
            {
                setEditor.Dispose();
                setEditor = null;
            }

            host = null;
        }
        #endregion

        #region IEnvironmentPresenter Members

        /// <summary>
        /// Guards the form's Initialize so the lists and the set are loaded once, until a Release
        /// resets it.
        /// </summary>
        private bool initialized;

        /// <summary>
        /// Filled by the out parameter of setEditor.Load during the form's Initialize; it stays
        /// null until then.
        /// </summary>
        private String[] setLoadingMessages;
        public String[] SetLoadingMessages
        {
            get 
            {
                if(setLoadingMessages != null)
                {
                    // A copy is returned, so callers that change the array leave the stored
                    // messages as they were.
                    return (String[])setLoadingMessages.Clone();
                }
                return null;
            }
        }

        IEnvironmentFormPresenter IEnvironmentPresenter.FormPresenter
        {
            get
            {
                return this;
            }
        }

        /// <summary>
        /// A null host is rejected before any state changes; a second call disposes the current
        /// editor and binds a new one to the new host's repository.
        /// </summary>
        void IPresenter.Initialize(IBCExtensionHost host)
        {
            if (host == null)
            {
                throw new ArgumentNullException("host");
            }
            this.host = host;
            if (setEditor != null)
            {
                setEditor.Dispose();
                setEditor = null;
            }

            setEditor = new LegacySetEditor(this.host.Repository);
        }

        /// <summary>
        /// Unlike the form's Release, this one disposes the editor without undoing pending changes.
        /// </summary>
        void IPresenter.Release()
        {
            if (initialized)
            {
                ClearCollections();
                initialized = false;
            }
            if(setEditor != null)
            { 
                setEditor.Dispose();
                setEditor = null;
            }
            host = null;
        }
        #endregion

        #region IEnvironmentFormPresenter Members

        /// <summary>
        /// The lists are refreshed before the set is loaded, and both steps need host and setEditor
        /// from IPresenter.Initialize.
        /// </summary>
        void IFormPresenter<EnvironmentSet>.Initialize(IForm<EnvironmentSet> originator)
        {
            if (!initialized)
            {
                RefreshCollections();
                setEditor.Load(out setLoadingMessages);
                initialized = true;
            }
        }

        /// <summary>
        /// Pending edits are undone before disposal, so closing the form without Apply discards
        /// them in the editor.
        /// </summary>
        void IFormPresenter<EnvironmentSet>.Release(IForm<EnvironmentSet> originator)
        {
            if (initialized)
            {
                ClearCollections();
                initialized = false;
            }
            if (setEditor != null)
            {
                if (setEditor.SetIsChanged)
                {
                    setEditor.Undo();
                }
                setEditor.Dispose();
                setEditor = null;
            }
            host = null;
        }

        /// <summary>
        /// Gets the current set and lets UpdateSet fill it from the form. It is assigned back to
        /// the editor only when Equals reports a difference, and then the editor validates it.
        /// </summary>
        bool IFormPresenter<EnvironmentSet>.Validate(IForm<EnvironmentSet> originator, out String[] errorMessages)
        {
            if (setEditor == null)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_SetEditorIsNotExists);
            }
            EnvironmentSet currentSet = this.Set;
            UpdateSet(currentSet);
            if (!this.Set.Equals(currentSet))
            {
                this.Set = currentSet;
            }
            return setEditor.Validate(out errorMessages);
        }

        /// <summary>
        /// Does nothing unless the editor reports changes. A failure during writing, the metadata
        /// save or the extension reset becomes a plain Exception whose message joins the resource
        /// text with the inner message; the original exception is not attached.
        /// </summary>
        void IFormPresenter<EnvironmentSet>.Apply(IForm<EnvironmentSet> originator, bool forcedRewrite)
        {
            if (setEditor == null)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_SetEditorIsNotExists);
            }
            if (setEditor.SetIsChanged)
            {
                try
                {
                    setEditor.Write(forcedRewrite);
                    // Runs only after the editor write has returned without an exception.
                    FenveTor.AssetManagement.UICommon.Utilities.SaveVaultEnvironmentPropertyToMetadata(host, Names.Legacy.StoragePropertySetName, Names.Legacy.GeneralSettingsPropertyName);
                    ResetUIExtensionAssignments();
                }
                catch (Exception ex)
                {
                    throw new Exception(FenveTor.AssetManagement.Common.ExceptionMessageBuilder.GetMessageWithInner(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotApplyChanges, ex));
                }
            }
        }

        /// <summary>
        /// UpdateSet invokes this delegate directly, so the form must subscribe before Validate is
        /// called.
        /// </summary>
        private event SetUpdatingEventHandler<EnvironmentSet> setUpdating;
        event SetUpdatingEventHandler<EnvironmentSet> IFormPresenter<EnvironmentSet>.SetUpdating
        {
            add
            {
                setUpdating += value;
            }
            remove
            {
                setUpdating -= value;
            }
        }

        /// <summary>
        /// With no editor the getter returns a fresh empty EnvironmentSet and the setter does
        /// nothing.
        /// </summary>
        private EnvironmentSet Set
        {
            get
            {
                return (setEditor == null) ? new EnvironmentSet() : setEditor.Set;
            }
            set
            {
                if (setEditor != null)
                {
                    setEditor.Set = value;
                }
            }
        }

        EnvironmentSet IFormPresenter<EnvironmentSet>.Set
        {
            get 
            {
                return Set;
            }
        }

        /// <summary>
        /// Each selector method wraps any binding failure in a PresenterException carrying its own
        /// resource message.
        /// </summary>
        void IEnvironmentFormPresenter.SetSearchScopeSelector(ComboBox control, bool? selectedId, bool canBeEraised)
        {
            try
            {
                this.SetSelectorControl<bool?>(control, selectedId, canBeEraised, SearchScopes);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetSearchScopeSelector, ex);
            }
        }

        void IEnvironmentFormPresenter.SetReferenceDirectionSelector(ComboBox control, bool? selectedId, bool canBeEraised)
        {
            try
            {
                this.SetSelectorControl<bool?>(control, selectedId, canBeEraised, ReferenceDirections);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetReferenceDirectionSelector, ex);
            }
        }

        /// <summary>
        /// Shares the check box overload with the tag-to-tag visibility selector below.
        /// </summary>
        void IEnvironmentFormPresenter.SetSelectableNewObjectsFolderSelector(CheckBox control, bool? selectedValue, bool canBeEraised)
        {
            try
            {
                SetSelectorControl(control, selectedValue, canBeEraised);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetSetTag2TagReferencesVisibilitySelector, ex);
            }
        }

        void IEnvironmentFormPresenter.SetTag2TagReferencesVisibilitySelector(CheckBox control, bool? selectedValue, bool canBeEraised)
        {
            try
            {
                SetSelectorControl(control, selectedValue, canBeEraised);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetSetTag2TagReferencesVisibilitySelector, ex);
            }
        }
        void IEnvironmentFormPresenter.SetPropertySelector(ComboBox control, MeridianPropertyId selectedId, bool canBeEraised)
        {
            try
            {
                this.SetSelectorControl<MeridianPropertyId>(control, selectedId, canBeEraised, PropertyDefs);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetPropertySelector, ex);
            }
        }

        void IEnvironmentFormPresenter.SetDocumentTypeSelector(ComboBox control, MeridianDocumentTypeId selectedId, bool canBeEraised)
        {
            try
            {
                this.SetSelectorControl<MeridianDocumentTypeId>(control, selectedId, canBeEraised, DocumentTypes);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetDocumentTypeSelector, ex);
            }
        }

        void IEnvironmentFormPresenter.SetReferenceTypeSelector(ComboBox control, MeridianReferenceTypeId selectedId, bool canBeEraised)
        {
            try
            {
                this.SetSelectorControl<MeridianReferenceTypeId>(control, selectedId, canBeEraised, ReferenceTypes);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetReferenceTypeSelector, ex);
            }
        }

        /// <summary>
        /// A null or empty id is replaced by the default view id, and no empty entry is offered.
        /// For example, an id of "" selects the default item, which RefreshNavigationViews put at
        /// index 0.
        /// </summary>
        void IEnvironmentFormPresenter.SetNavigationViewSelector(ComboBox control, MeridianNavigationViewDisplayId selectedId)
        {
            try
            {
                this.SetSelectorControl<MeridianNavigationViewDisplayId>(control, (selectedId != null && (String)selectedId != String.Empty) ? selectedId : defaultNavigationViewId, false, NavigationViews);
            }
            catch (Exception ex)
            {
                throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetNavigationViewSelector, ex);
            }
        }

        void IEnvironmentFormPresenter.SetTextBox(TextBox control, String selectedValue)
        {
            control.Text = selectedValue;
        }

        /// <summary>
        /// May return null once either Release has run.
        /// </summary>
        IBCExtensionHost IEnvironmentFormPresenter.GetExtHost()
        {
            return host;
        }
        #endregion

        #region Implementation methods

        /// <summary>
        /// Cached item lists copied by SetSelectorControl; the first four are reloaded from the
        /// repository environment.
        /// </summary>
        private List<DisplayableItem<MeridianPropertyId>> PropertyDefs { get; set; }
        private List<DisplayableItem<MeridianDocumentTypeId>> DocumentTypes { get; set; }
        private List<DisplayableItem<MeridianReferenceTypeId>> ReferenceTypes { get; set; }
        private List<DisplayableItem<MeridianNavigationViewDisplayId>> NavigationViews { get; set; }
        private List<DisplayableItem<bool?>> SearchScopes { get; set; }
        private List<DisplayableItem<bool?>> ReferenceDirections { get; set; }

        /// <summary>
        /// Subscribers first write control values into the set. A template view equal to the
        /// default is then stored as null, the reverse of the mapping in SetNavigationViewSelector.
        /// A null set is skipped, with no event raised.
        /// </summary>
        private void UpdateSet(EnvironmentSet currentSet)
        {
            if(currentSet == null)
            {
                return;
            }
            setUpdating(currentSet);
            if (currentSet.tagSet != null && currentSet.tagSet.templateView == defaultNavigationViewId)
            {
                currentSet.tagSet.templateView = null;
            }
            if (currentSet.documentSet != null && currentSet.documentSet.templateView == defaultNavigationViewId)
            {
                currentSet.documentSet.templateView = null;
            }
        }

        /// <summary>
        /// Binds a copy of the cached list, so the inserts below never change the cached list.
        /// Worked example: cached [A, B], selectedId X not in it, canBeEraised true gives [empty,
        /// X, A, B] with X selected; with selectedId null it gives [empty, A, B] with empty
        /// selected.
        /// </summary>
        private void SetSelectorControl<IdT>(
                ComboBox control,
                IdT selectedId, 
                bool canBeEraised, 
                List<DisplayableItem<IdT>> primaryItemList
            )
        {
            // Redrawing is suspended while the items change, and the finally block restores it
            // even if binding throws.
            control.BeginUpdate();
            try
            {
                // A fresh BindingContext gives this control its own currency manager, so its
                // position does not follow other controls bound to the form's context.
                control.BindingContext = new BindingContext();

                List<DisplayableItem<IdT>> list = new List<DisplayableItem<IdT>>(primaryItemList);

                DisplayableItem<IdT> selected = null;
                if (selectedId != null)
                {
                    // A stored id missing from the repository list still shows, as a factory-made
                    // item placed first; if the factory returns null nothing is added and no item
                    // is selected.
                    if( (selected = list.Find(item => item.Id.Equals(selectedId))) == null)
                    {
                        selected = DisplayableItemFactory.Create(selectedId);
                        if (selected != null)
                        {
                            list.Insert(0, selected);
                        }
                    }
                }

                if (canBeEraised)
                {
                    DisplayableItem<IdT> empty = DisplayableItemFactory.CreateEmpty<IdT>();
                    if (empty != null)
                    {
                        list.Insert(0, empty);
                        if (selectedId == null)
                        {
                            selected = empty;
                        }
                    }
                }
                control.DataSource = list;
                // These are member names resolved by reflection at binding time, so they must
                // match the item type's member names.
                control.ValueMember = "id";
                control.DisplayMember = "text";
                // If selectedId is null and no empty item was added, selected stays null and the
                // box shows no selection.
                control.SelectedItem = selected;
            }
            finally
            {
                control.EndUpdate();
            }
        }
        /// <summary>
        /// The check box has three states only when it can be erased. Then null maps to
        /// Indeterminate; otherwise null shows as unchecked.
        /// </summary>
        private void SetSelectorControl(
                CheckBox control,
                bool? selectedValue,
                bool canBeEraised 
            )
        {
            control.ThreeState = canBeEraised;
            if (control.ThreeState)
            {
                control.CheckState = !selectedValue.HasValue ? CheckState.Indeterminate : selectedValue.Value ? CheckState.Checked : CheckState.Unchecked;
            }
            else
            {
                control.Checked = selectedValue ?? false;
            }
        }
        /// <summary>
        /// One environment object serves all four loads and is disposed afterward; each Refresh
        /// method also clears its own list before filling it.
        /// </summary>
        private void RefreshCollections()
        {
            ClearCollections();
            using (BCEnvironment environment = host.Repository.Environment)
            {
                RefreshPropertyDefs(environment);
                RefreshDocumentTypes(environment);
                RefreshNavigationViews(environment);
                RefreshReferenceTypes(environment);
            }
        }

        /// <summary>
        /// SearchScopes and ReferenceDirections are fixed and are not cleared here.
        /// </summary>
        private void ClearCollections()
        {
            PropertyDefs.Clear();
            DocumentTypes.Clear();
            ReferenceTypes.Clear();
            NavigationViews.Clear();
        }

        /// <summary>
        /// false stands for searching the description only and true for searching all.
        /// </summary>
        private void FillSearchScopes()
        {
            SearchScopes.Add(new BoolDisplayableItem(false, AssetManagement_UI_Settings.Environment_Presenter_SearchScope_Description_DescriptionOnly));
            SearchScopes.Add(new BoolDisplayableItem(true, AssetManagement_UI_Settings.Environment_Presenter_SearchScope_Description_All));
        }

        /// <summary>
        /// false stands for outgoing references and true for incoming ones.
        /// </summary>
        private void FillReferenceDirections()
        {
            ReferenceDirections.Add(new BoolDisplayableItem(false, AssetManagement_UI_Settings.Environment_Presenter_RefenceDirection_Description_Outgoing));
            ReferenceDirections.Add(new BoolDisplayableItem(true, AssetManagement_UI_Settings.Environment_Presenter_RefenceDirection_Description_Incoming));
        }

        /// <summary>
        /// Each property definition is disposed after it is read. Names beginning with "_", "*" or
        /// "%" are skipped, and the rest are sorted by display text.
        /// </summary>
        private void RefreshPropertyDefs(BCEnvironment environment)
        {
            PropertyDefs.Clear();
            const String legacyIndexPropertyStartSymbol = "%";
            using (BCReadOnlyCollection<BCPropertyDef> allDocumentProperties = environment.AllDocumentProperties)
                for (Int32 index = 0; index < allDocumentProperties.Count; index++)
                {
                    using (BCPropertyDef propertyDef = allDocumentProperties[index])
                    {
                        if (propertyDef != null)
                        {
                            String propertyName = propertyDef.Name;
                            if (!propertyName.StartsWith("_") && !propertyName.StartsWith("*") && !propertyName.StartsWith(legacyIndexPropertyStartSymbol))
                            {
                                // The filter tests Name, but the stored id is FullName, paired
                                // with DisplayName as the shown text.
                                PropertyDefs.Add(new MeridianObjectIdDisplayableItem<MeridianPropertyId>((MeridianPropertyId)propertyDef.FullName, propertyDef.DisplayName));
                            }
                        }
                    }
                }
            PropertyDefs.Sort(MeridianObjectIdDisplayableItem<MeridianPropertyId>.ComparisionByText);
        }

        /// <summary>
        /// Uses the same prefix filter as the property list, but the id here is the type's Name.
        /// </summary>
        private void RefreshDocumentTypes(BCEnvironment environment)
        {
            DocumentTypes.Clear();
            using (BCCollection<BCDocumentType> allDocumentTypes = environment.DocumentTypes)
                for (Int32 index = 0; index < allDocumentTypes.Count; index++)
                {
                    using (BCDocumentType _DocumentType = allDocumentTypes[index])
                    {
                        if (_DocumentType != null)
                        {
                            String documentTypeName = _DocumentType.Name;
                            if(!documentTypeName.StartsWith("_") && !documentTypeName.StartsWith("*") && !documentTypeName.StartsWith("%"))
                            {
                                DocumentTypes.Add(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>((MeridianDocumentTypeId)documentTypeName, _DocumentType.DisplayName));
                            }
                        }
                    }
                }
            DocumentTypes.Sort(MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>.ComparisionByText);
        }

        /// <summary>
        /// Reference types get no prefix filter; every non-null entry is listed by Name with
        /// DisplayName as its text.
        /// </summary>
        private void RefreshReferenceTypes(BCEnvironment environment)
        {
            ReferenceTypes.Clear();
            using (BCCollection<BCDocRefType> allRefTypes = environment.DocRefTypes)
                for (Int32 index = 0; index < allRefTypes.Count; index++)
                {
                    using (BCDocRefType refType = allRefTypes[index])
                    {
                        if (refType != null)
                        {
                            ReferenceTypes.Add(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeId>((MeridianReferenceTypeId)refType.Name, refType.DisplayName));
                        }
                    }
                }
            ReferenceTypes.Sort(MeridianObjectIdDisplayableItem<MeridianReferenceTypeId>.ComparisionByText);
        }

        /// <summary>
        /// Unlike the other lists, the id comes from DisplayName and the shown text from Name.
        /// </summary>
        private void RefreshNavigationViews(BCEnvironment environment)
        {
            NavigationViews.Clear();
            using (BCCollection<BCNavigationView> allViews = environment.NavigationViews)
                for (Int32 index = 0; index < allViews.Count; index++)
                {
                    using (BCNavigationView navigateView = allViews[index])
                    {
                        if (navigateView != null)
                        {
                            NavigationViews.Add(new MeridianObjectIdDisplayableItem<MeridianNavigationViewDisplayId>((MeridianNavigationViewDisplayId)navigateView.DisplayName, navigateView.Name));
                        }
                    }
                }
            NavigationViews.Sort(MeridianObjectIdDisplayableItem<MeridianNavigationViewDisplayId>.ComparisionByText);
            // After sorting, the default view is moved to index 0. For example, sorted [A,
            // Default, C] becomes [Default, A, C]. If the repository has no such view, an item is
            // made whose text is the id itself.
            Int32 defaultNavigationViewIdx = NavigationViews.FindIndex(p => (MeridianObjectId)p.Id == defaultNavigationViewId);
            DisplayableItem<MeridianNavigationViewDisplayId> defaultNavigationViewItem;
            if (defaultNavigationViewIdx >= 0)
            {
                defaultNavigationViewItem = NavigationViews[defaultNavigationViewIdx];
                NavigationViews.RemoveAt(defaultNavigationViewIdx);
            }
            else
            {
                defaultNavigationViewItem = new MeridianObjectIdDisplayableItem<MeridianNavigationViewDisplayId>(defaultNavigationViewId, (String)defaultNavigationViewId);
            }
            NavigationViews.Insert(0, defaultNavigationViewItem);
        }

        /// <summary>
        /// Compared against template views in UpdateSet and against list ids in
        /// RefreshNavigationViews.
        /// </summary>
        private MeridianNavigationViewDisplayId defaultNavigationViewId = new MeridianNavigationViewDisplayId((MeridianPropertyId)AssetManagement_UI_Settings.Environment_Presenter_DefaultViewName);

        /// <summary>
        /// Runs after new settings are written. Each of the four UI extensions is looked up by its
        /// type name, and its registration is reset only if the lookup finds it.
        /// </summary>
        private void ResetUIExtensionAssignments()
        {
            BCEnvironment environment = host.Repository.Environment;
            BCComRef whereUsedExtensionRef = FenveTor.AssetManagement.UICommon.UIExtensions.UIExtensionsHelper.GetUIExtensionByName(typeof(WhereUsedUIExtension).Name, environment);
            if (whereUsedExtensionRef != null)
            {
                WhereUsedUIExtensionComposer.ResetRegistration(whereUsedExtensionRef, environment);
            }
            BCComRef tagsExtensionRef = FenveTor.AssetManagement.UICommon.UIExtensions.UIExtensionsHelper.GetUIExtensionByName(typeof(TagsUIExtension).Name, environment);
            if (tagsExtensionRef != null)
            {
                TagsUIExtensionComposer.ResetRegistration(tagsExtensionRef, environment);
            }
            BCComRef tagsSmartSearchExtensionRef = FenveTor.AssetManagement.UICommon.UIExtensions.UIExtensionsHelper.GetUIExtensionByName(typeof(TagsSmartSearchUIExtension).Name, environment);
            if (tagsSmartSearchExtensionRef != null)
            {
                TagsSmartSearchUIExtensionComposer.ResetRegistration(tagsSmartSearchExtensionRef, environment);
            }
            BCComRef tags4TagExtensionRef = FenveTor.AssetManagement.UICommon.UIExtensions.UIExtensionsHelper.GetUIExtensionByName(typeof(Tags4TagUIExtension).Name, environment);
            if (tags4TagExtensionRef != null)
            {
                Tags4TagUIExtensionComposer.ResetRegistration(tags4TagExtensionRef, environment);
            }
        }
        #endregion

    }
}
