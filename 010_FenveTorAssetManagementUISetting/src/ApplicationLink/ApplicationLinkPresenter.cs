/*
 * Holds the application link sets that a set editor loads from the repository, tracks which set is
 * selected, and fills WinForms selectors with choices read from the repository and from fixed
 * tables. IPresenter.Initialize must run first, because it stores the host and creates the editor
 * that the form-level Initialize loads from. Before the selection changes, a set is created, or
 * validation runs, GetUpdates raises SetUpdating so the form can copy its edits into the selected
 * set. Validate hands the whole list to the editor, Apply writes it when the editor reports
 * changes, and Release undoes unsaved changes and remembers the selected name for the next
 * Initialize.
 */
using FenveTor.AssetManagement.Settings;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.ApplicationLink.Implementation;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UI.Settings.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace FenveTor.AssetManagement.UI.Settings.ApplicationLink
{
	/// <summary>
	/// Acts as both the outer presenter and its form presenter, so FormPresenter returns this same
	/// object and both sets of methods share the fields below.
	/// </summary>
	public class ApplicationLinkPresenter : IApplicationLinkPresenter, IApplicationLinkFormPresenter
	{
		#region Controlled data
		#region State data
		/// <summary>
		/// Stored by IPresenter.Initialize; RefreshCollections and Apply read the repository and
		/// environment through it.
		/// </summary>
		private IBCExtensionHost host;
		/// <summary>
		/// Owned by this presenter: it is disposed and replaced on each IPresenter.Initialize and
		/// disposed on Release and in the finalizer.
		/// </summary>
		private IApplicationLinkSetEditor setEditor;
		/// <summary>
		/// Set only by the form-level Initialize and cleared by either Release, so repeated
		/// Initialize or Release calls do nothing.
		/// </summary>
		private bool initialized;
		/// <summary>
		/// Filled by the editor's Load as an out argument during the form-level Initialize.
		/// </summary>
		private string[] setLoadingMessages;

		/// <summary>
		/// Working copy of the sets being edited; after the form-level Initialize,
		/// EmptySetListCheckAndFix keeps at least one set in it.
		/// </summary>
		private List<ApplicationLinkSet> setList = new List<ApplicationLinkSet>();
		/// <summary>
		/// Index into setList of the set shown in the form; -1 until the form-level Initialize sets
		/// it.
		/// </summary>
		private int selectedSubset = -1;
		/// <summary>
		/// Saved by the form-level Release so the next Initialize reselects a set of that name, or
		/// index 0 if none matches.
		/// </summary>
		private string oldSelectedName = string.Empty;

		/// <summary>
		/// Returns a clone, so callers cannot change the stored messages; null until sets have been
		/// loaded.
		/// </summary>
		public string[] SetLoadingMessages { get { return setLoadingMessages == null ? null : (string[])setLoadingMessages.Clone(); } }

		/// <summary>
        /// Process set updating event.
        /// </summary>
		private event SetUpdatingEventHandler<ApplicationLinkSet> setUpdating;

		/// <summary>
		/// The explicit interface event forwards subscriptions to the private event that GetUpdates
		/// raises.
		/// </summary>
		event SetUpdatingEventHandler<ApplicationLinkSet> IFormPresenter<ApplicationLinkSet>.SetUpdating
		{
			add { this.setUpdating += value; }
			remove { this.setUpdating -= value; }
		}

		/// <summary>
		/// Exposes a copy of the selected set through the Set property, not the stored instance.
		/// </summary>
		ApplicationLinkSet IFormPresenter<ApplicationLinkSet>.Set { get { return this.Set; } }
		#endregion

        #region Service data

        // A setting set name must be suit this regular expression.
		private static readonly Regex setNameRegex = new Regex(@"^[_A-Za-z\u00C0-\u00D6\u00D8-\u00F6\u00F8-\u02FF\u0370-\u037D\u037F-\u1FFF\u200C-\u200D\u2070-\u218F\u2C00-\u2FEF\u3001-\uD7FF\uF900-\uFDCF\uFDF0-\uFFFD]{1}[_A-Za-z\u00C0-\u00D6\u00D8-\u00F6\u00F8-\u02FF\u0370-\u037D\u037F-\u1FFF\u200C-\u200D\u2070-\u218F\u2C00-\u2FEF\u3001-\uD7FF\uF900-\uFDCF\uFDF0-\uFFFD.\-0-9\u00B7\u0300-\u036F\u203F-\u2040]{0,}$",
			RegexOptions.Singleline);

		// Supported systems and their versions
		private static List<KeyValuePair<string, List<string>>> supportedSystems = new List<KeyValuePair<string, List<string>>>()
		{
			new KeyValuePair<string,List<string>>("Maximo", new List<string>()
			{
				 "4.1.1", "5.1", "5.2", "6"
			}),
			new KeyValuePair<string,List<string>>("SAP", null),
			new KeyValuePair<string,List<string>>("Ultimo", null),
			new KeyValuePair<string, List<string>>("FAMIS", null),
			new KeyValuePair<string, List<string>>("Shop Floor Web Client", null),
			new KeyValuePair<string, List<string>>("Other MMS", null)
		};

		/// <summary>
		/// Supported Maximo object types and their IDs.
		/// </summary>
		private static Dictionary<string, string> maximoObjectTypes = new Dictionary<string, string>
		{
			{ "Company", "company" },
			{ "Condition Monitoring", null},
			{ "Craft", null},
			{ "Equipment", "eqnum"},
			{ "Failure Code", "failurecode"},
			{ "Hazard", "hazardid"},
			{ "Inventory", null},
			{ "Invoice", "invoicenum"},
			{ "Item", "itemnum"},
			{ "Job Plan", "jpnum"},
			{ "Labor", "laborcode"},
			{ "Labor Group", null},
			{ "Location", "location"},
			{ "Lock out/Tag out", "lockoutid"},
			{ "Preventive Maintenance", "pmnum"},
			{ "Purchase Order", "ponum"},
			{ "Purchase Requisition", "prnum"},
			{ "Receiving", null},
			{ "Request for Quotation", "rfqnum"},
			{ "Route", "route"},
			{ "Safety Hazard", null},
			{ "Safety Plan", "safetyplanid"},
			{ "Safety Precaution", "precautionid"},
			{ "Service Contract", "contract"},
			{ "Tool", "toolnum"},
			{ "Work Order", "wonum"},
			{ "Other", null }
		};

		/// <summary>
		/// Filters supported by BCAPI.
		/// </summary>
		private static List<string> filterCriteriaList = new List<string>
		{
			"Equals",
			"Contains",
			"Starts with",
			"DOS Wildcard"
		};
        #endregion

        #region Lists
        /// <summary>
        /// Property list for selectors. Collections must be
        /// fullfilled each time when this set is got from the repository.
        /// </summary>
        private List<DisplayableItem<MeridianPropertyId>> PropertyDefs { get; set; }

        /// <summary>
        /// Document type list for selectors. Collections must be
        /// fullfilled each time when this set is got from the repository.
        /// </summary>
        private List<DisplayableItem<MeridianDocumentTypeId>> DocumentTypes { get; set; }

        /// <summary>
        /// Reference type list for selectors. Collections must be
        /// fullfilled each time when this set is got from the repository.
        /// </summary>
        private List<DisplayableItem<MeridianReferenceTypeDisplayId>> ReferenceTypes { get; set; }

        /// <summary>
        /// Users list for selectors. Collections must be
        /// fullfilled each time when this set is got from the repository.
        /// </summary>
        private List<DisplayableItem<string>> MeridianUsers { get; set; }

        /// <summary>
        /// Application object types for selectors. 
        /// </summary>
        private static List<DisplayableItem<string>> ApplicationObjectTypes { get; set; }

        /// <summary>
        /// Filter criterias for selectors. 
        /// </summary>
        private static List<DisplayableItem<string>> FilterCriterias { get; set; }
		#endregion
		#endregion

		/// <summary>
		/// Static constructor.
		/// </summary>
		static ApplicationLinkPresenter()
		{
			// Static field initializers run before this body in textual order, so
			// maximoObjectTypes and filterCriteriaList are already filled when these lists are
			// built from them.
			RefreshApplicationObjectTypes();
			RefreshFilterCriterias();
		}

		#region Constructor / Destructor
		public ApplicationLinkPresenter()
		{
			// Any failure while creating the per-instance selector lists is rethrown as a
			// PresenterException.
			try
			{
				PropertyDefs = new List<DisplayableItem<MeridianPropertyId>>();
				DocumentTypes = new List<DisplayableItem<MeridianDocumentTypeId>>();
				ReferenceTypes = new List<DisplayableItem<MeridianReferenceTypeDisplayId>>();
				MeridianUsers = new List<DisplayableItem<string>>();
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotCreateObject, e);
			}
		}

		/// <summary>
		/// Destructor which gives a chance to release unmanaged resources.
		/// </summary>
		~ApplicationLinkPresenter()
		{
			// Disposes the editor if the presenter is finalized without Release being called.
			if (this.setEditor != null)
			{
				this.setEditor.Dispose();
				this.setEditor = null;
			}
			this.host = null;
		}
		#endregion

		IApplicationLinkFormPresenter IApplicationLinkPresenter.FormPresenter { get { return this; } }

		/// <summary>
		/// Must be called before the form-level Initialize, which loads sets through the editor
		/// created here.
		/// </summary>
		void IPresenter.Initialize(IBCExtensionHost host)
		{
			if (host == null) throw new ArgumentNullException("host");
			this.host = host;

			// A repeated Initialize disposes the previous editor before replacing it.
			if (this.setEditor != null)
			{
				this.setEditor.Dispose();
				this.setEditor = null;
			}

			this.setEditor = new LegacySetEditor(host.Repository);
		}

		/// <summary>
		/// Clears the selector lists only when form state was loaded, then disposes the editor and
		/// drops the host.
		/// </summary>
		void IPresenter.Release()
		{
			if (this.initialized)
			{
				this.ClearCollections();
				this.initialized = false;
			}

			if (this.setEditor != null)
			{
				this.setEditor.Dispose();
				this.setEditor = null;
			}
			this.host = null;
		}

		#region Helpers
		/// <summary>
        /// Set selector control with the given <see cref="ComboBox"/> object and
        /// the selected ID value.
        /// </summary>
        /// <param name="control">Selector.</param>
        /// <param name="selectedId">Selected ID.</param>
        /// <param name="primaryItemList"></param>
		private void SetSelectorControl<IdT>(ComboBox control, IdT selectedId, bool canBeEraised, List<DisplayableItem<IdT>> primaryItemList)
		{
			// BeginUpdate and EndUpdate, the latter in finally, stop the combo box from repainting
			// while its data source is replaced.
			control.BeginUpdate();

			try
			{
				// A fresh BindingContext gives the control its own currency manager, so its
				// position isn't shared with other controls bound to the same list.
				control.BindingContext = new BindingContext();

				// Copies the shared list so items inserted below don't change PropertyDefs,
				// DocumentTypes or the other source lists.
				List<DisplayableItem<IdT>> items = new List<DisplayableItem<IdT>>(primaryItemList);

				// If the selected item isn't in the item collection, it will be added
				DisplayableItem<IdT> selectedItem = null;
				if (selectedId != null)
				{
					// A selected id missing from the list gets a factory-made item at the top; if
					// the factory returns null, nothing is inserted and no item is selected for
					// that id.
					if ((selectedItem = items.Find(p => p.Id.Equals(selectedId))) == null)
					{
						if ((selectedItem = DisplayableItemFactory.Create(selectedId)) != null)
						{
							items.Insert(0, selectedItem);
						}
					}
				}

				// Empty item will be added, if it needs.
				if (canBeEraised)
				{
					// The empty item goes to index 0, ahead of any inserted selected item. For
					// list [A,B] with selected X missing and canBeEraised, items become
					// [empty,X,A,B] and X is selected; with a null selectedId they become
					// [empty,A,B] and empty is selected.
					DisplayableItem<IdT> emptyItem = DisplayableItemFactory.CreateEmpty<IdT>();
					if (emptyItem != null)
					{
						items.Insert(0, emptyItem);
						if (selectedId == null)
						{
							selectedItem = emptyItem;
						}
					}
				}

				// The data source is assigned before the value and display members, which name the
				// item members "id" and "text".
				control.DataSource = items;
				control.ValueMember = "id";
				control.DisplayMember = "text";

				// Selected item
				control.SelectedItem = selectedItem;
			}
			finally
			{
				control.EndUpdate();
			}
		}

		/// <summary>
		/// ListBox version for multiple selection: each non-null id is matched with
		/// selectedId.Equals(p.Id), and a missing one is created with a null description and
		/// inserted at the top. Ids the factory can't create are skipped. For ids [R1,Rx] and list
		/// [R1,R2], the items become [Rx,R1,R2] and both R1 and Rx are selected.
		/// </summary>
		private void SetSelectorControlByDescriptionList<IdT>(ListBox control, IList<IdT> selectedIds, IList<DisplayableItem<IdT>> primaryItemList)
			where IdT : class
		{
			control.BeginUpdate();

			try
			{
				// A separate BindingContext keeps this list box's position apart from other
				// controls bound to the same items.
				control.BindingContext = new BindingContext();

				List<DisplayableItem<IdT>> items = new List<DisplayableItem<IdT>>(primaryItemList);

				List<DisplayableItem<IdT>> selectedItems = new List<DisplayableItem<IdT>>();

				// Selected reference types
				if (selectedIds != null && selectedIds.Count > 0)
				{
					foreach (var selectedId in selectedIds)
					{
						if (selectedId != null)
						{
							DisplayableItem<IdT> selectedItem = null;
							if ((selectedItem = items.Find(p => selectedId.Equals(p.Id))) == null)
							{
								if ((selectedItem = DisplayableItemFactory.Create(selectedId, null)) != null)
								{
									items.Insert(0, selectedItem);
								}
								else
								{
									continue;
								}
							}

							selectedItems.Add(selectedItem);
						}
					}
				}

				// Items are selected only after binding, by finding each selected item's index in
				// the bound Items collection.
				control.DataSource = items;
				control.ValueMember = "id";
				control.DisplayMember = "text";

				// Selected items
				foreach (var selectedItem in selectedItems)
					control.SetSelected(control.Items.IndexOf(selectedItem), true);
			}
			finally
			{
				control.EndUpdate();
			}
		}

		/// <summary>
		/// ListView version: the rows are rebuilt from scratch and check boxes show the selection
		/// instead of list selection, with the same rules for missing or uncreatable ids as the
		/// ListBox version.
		/// </summary>
		private void SetSelectorControlByDescriptionList<IdT>(ListView control, IList<IdT> selectedIds, IList<DisplayableItem<IdT>> primaryItemList)
			where IdT : class
		{
			control.BeginUpdate();

			try
			{
				// Reset screen
				control.Items.Clear();

				// Prepare item collection
				List<DisplayableItem<IdT>> items = new List<DisplayableItem<IdT>>(primaryItemList);

				// Selected items
				List<DisplayableItem<IdT>> selectedItems = new List<DisplayableItem<IdT>>();
				if (selectedIds != null && selectedIds.Count > 0)
				{
					foreach (var selectedId in selectedIds)
					{
						if (selectedId != null)
						{
							DisplayableItem<IdT> selectedItem = null;
							if ((selectedItem = items.Find(p => selectedId.Equals(p.Id))) == null)
							{
								if ((selectedItem = DisplayableItemFactory.Create(selectedId, null)) != null)
								{
									items.Insert(0, selectedItem);
								}
								else
								{
									continue;
								}
							}

							selectedItems.Add(selectedItem);
						}
					}
				}

				// Display items
				foreach (var item in items)
				{
					// The first column shows the id's string form and the sub-item shows its
					// description; a row is checked when its item was matched or created for a
					// selected id.
					ListViewItem lvi = control.Items.Add(item.Id.ToString());
					lvi.SubItems.Add(item.Description);

					// Set the selection state
					if (selectedItems.Contains(item))
						lvi.Checked = true;
				}
			}
			finally
			{
				control.EndUpdate();
			}
		}
		#endregion

		#region IApplicationLinkFormPresenter implementation
		/// <summary>
		/// Returns null, not an empty list, when there are no sets; names are returned in setList
		/// order.
		/// </summary>
		List<string> IApplicationLinkFormPresenter.SetNames
		{
			get
			{
				List<string> names = new List<string>();
				foreach (var set in setList)
				{
					names.Add(set.Name);
				}
				return names.Count <= 0 ? null : names;
			}
		}

		/// <summary>
		/// GetUpdates runs first so edits to the current set are stored before the index can
		/// change; a null or unknown name leaves the selection unchanged and returns false.
		/// </summary>
		bool IApplicationLinkFormPresenter.SelectSet(string name)
		{
			this.GetUpdates();

			if (name == null) return false;

			int index = setList.FindIndex(p => p.Name == name);
			if (index < 0) return false;

			this.selectedSubset = index;
			return true;
		}

		/// <summary>
		/// Checks run in order and the first failure gives a single message: empty name, a name
		/// already used (exact, case-sensitive match), a name containing a space, then the pattern,
		/// whose first character must be a letter, underscore or one of the listed Unicode ranges.
		/// For example, "My Link" fails the space check, and "1abc" fails the pattern because a
		/// digit may not come first.
		/// </summary>
		bool IApplicationLinkFormPresenter.NewSetNameIsValid(string name, out string[] errorMessages)
		{
			if (string.IsNullOrEmpty(name))
			{
				errorMessages = new string[] { AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_ApplicationLinkNameIsNotEntered };
			}
			else if (((IApplicationLinkFormPresenter)this).SetNames.Contains(name))
			{
				errorMessages = new string[] { string.Format(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_DuplicatedConfigurationName, name) };
			}
			else if (name.Contains(" "))
			{
				errorMessages = new string[] { string.Format(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_ApplicationLinkNameContainsSpace, name) };
			}
			else if (!setNameRegex.IsMatch(name))
			{
				errorMessages = new string[] 
				{ 
					string.Format(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_ApplicationLinkNameIsInvalid, name) 
				};
			}
			else
			{
				errorMessages = null;
				return true;
			}

			return false;
		}

		/// <summary>
		/// Stores the current set's edits, validates the name, and appends a new set at the end;
		/// the selected index stays the same.
		/// </summary>
		bool IApplicationLinkFormPresenter.CreateNewSet(string name, out string[] errorMessages)
		{
			this.GetUpdates();

			if (!((IApplicationLinkFormPresenter)this).NewSetNameIsValid(name, out errorMessages)) return false;

			setList.Add(new ApplicationLinkSet(name));
			errorMessages = null;
			return true;
		}

		/// <summary>
		/// The post-decrement removes the selected set and moves the selection back one. With three
		/// sets and index 2 selected, the set at 2 is removed and index 1 is selected; with index 0
		/// selected, the index drops to -1 and is clamped to 0, the former second set. If the list
		/// becomes empty, a default set is added.
		/// </summary>
		void IApplicationLinkFormPresenter.RemoveCurrentSet()
		{
			setList.RemoveAt(this.selectedSubset--);
			if (this.selectedSubset < 0)
			{
				this.selectedSubset = 0;
			}

			this.EmptySetListCheckAndFix();
		}

		/// <summary>
		/// Each selector setter below passes its source list to a shared helper and wraps any
		/// failure in a PresenterException with its own message.
		/// </summary>
		void IApplicationLinkFormPresenter.SetPropertySelector(ComboBox control, MeridianPropertyId selectedId, bool canBeEraised)
		{
			try
			{
				this.SetSelectorControl(control, selectedId, canBeEraised, PropertyDefs);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetPropertySelector, e);
			}
		}

		void IApplicationLinkFormPresenter.SetDocumentTypeSelector(ComboBox control, MeridianDocumentTypeId selectedId, bool canBeEraised)
		{
			try
			{
				this.SetSelectorControl(control, selectedId, canBeEraised, DocumentTypes);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetDocumentTypeSelector, e);
			}
		}

		void IApplicationLinkFormPresenter.SetReferenceTypeSelector(ListBox control, IList<MeridianReferenceTypeDisplayId> selectedDisplayNames)
		{
			try
			{
				this.SetSelectorControlByDescriptionList(control, selectedDisplayNames, ReferenceTypes);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetReferenceTypeSelector, e);
			}
		}

		void IApplicationLinkFormPresenter.SetReferenceTypeSelector(ListView control, IList<MeridianReferenceTypeDisplayId> selectedDisplayNames)
		{
			try
			{
				this.SetSelectorControlByDescriptionList(control, selectedDisplayNames, ReferenceTypes);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetReferenceTypeSelector, e);
			}
		}

		void IApplicationLinkFormPresenter.SetMeridianUserSelector(ComboBox control, string selectedUser, bool canBeEraised)
		{
			try
			{
				this.SetSelectorControl(control, selectedUser, canBeEraised, MeridianUsers);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.Environment_Presenter_ErrMsg_CannotSetReferenceTypeSelector, e);
			}
		}

		void IApplicationLinkFormPresenter.SetApplicationObjectTypeSelector(ComboBox control, string selectedType, bool canBeEraised)
		{
			try
			{
				this.SetSelectorControl(control, selectedType, canBeEraised, ApplicationObjectTypes);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_CannotSetApplicationObjectTypeSelector, e);
			}
		}

		/// <summary>
		/// Maps an object type name to its Maximo key field, e.g. "Work Order" gives "wonum"; types
		/// stored with no field, such as "Craft", and unknown names both give null.
		/// </summary>
		string IApplicationLinkFormPresenter.FilterArgumentByApplicationObjectType(string applicationObjectType)
		{
			return maximoObjectTypes.ContainsKey(applicationObjectType) ? maximoObjectTypes[applicationObjectType] : null;
		}

		void IApplicationLinkFormPresenter.SetFilterCriteriaSelector(ComboBox control, string selectedCriteria, bool canBeEraised)
		{
			try
			{
				this.SetSelectorControl(control, selectedCriteria, canBeEraised, FilterCriterias);
			}
			catch (Exception e)
			{
				throw new PresenterException(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_CannotSetFilterCriteriaSelector, e);
			}
		}

		/// <summary>
		/// Builds a typed data set with a "none" row that has a null name, one row per supported
		/// system, and child version rows for the systems that list versions. A missing selected
		/// system is treated as an empty one.
		/// </summary>
		void IApplicationLinkFormPresenter.SetSystemSelectors(ComboBox nameSelector, ComboBox versionSelector, AmSystemSettings selectedSystem)
		{
			if (selectedSystem == null) selectedSystem = new AmSystemSettings();

			SystemSelectionDataSet systemSelectionDataSet = new SystemSelectionDataSet();

			systemSelectionDataSet.SystemName.AddSystemNameRow(null, AssetManagement_UI_Settings.ApplicationLink_Presenter_SupportedAMSystemName_None);
			foreach (KeyValuePair<string, List<string>> systemSetting in supportedSystems)
			{
				SystemSelectionDataSet.SystemNameRow systemNameRow = systemSelectionDataSet.SystemName.NewSystemNameRow();
				systemNameRow.name = systemSetting.Key;
				systemNameRow.description = systemSetting.Key;
				systemSelectionDataSet.SystemName.AddSystemNameRow(systemNameRow);

				// Systems whose version list is null get no version rows.
				if (systemSetting.Value != null)
				{
					foreach (string version in systemSetting.Value)
					{
						systemSelectionDataSet.SystemVersion.AddSystemVersionRow(systemNameRow, version, version);
					}
				}
			}

			SystemSelectionDataSet.SystemNameRow selectedSystemNameRow = null;
			SystemSelectionDataSet.SystemVersionRow selectedSystemVersionRow = null;
			if (!string.IsNullOrEmpty(selectedSystem.Name))
			{
				// Single quotes are doubled to escape them in the DataTable filter expression,
				// e.g. O'Brien becomes 'O''Brien'.
				string nameFilter = string.Format("{0} = '{1}'", systemSelectionDataSet.SystemName.nameColumn.ColumnName, selectedSystem.Name.Replace("'", "''"));
				DataRow[] rows = systemSelectionDataSet.SystemName.Select(nameFilter);
				selectedSystemNameRow = rows.Length > 0 ? rows[0] as SystemSelectionDataSet.SystemNameRow : null;
				// A saved system that is not among the supported ones is still shown, as an added
				// row whose description marks it as not supported.
				if (selectedSystemNameRow == null)
				{
					selectedSystemNameRow = systemSelectionDataSet.SystemName.NewSystemNameRow();
					selectedSystemNameRow.name = selectedSystem.Name;
					selectedSystemNameRow.description = string.Format(AssetManagement_UI_Settings.ApplicationLink_Presenter_SupportedAMSystemName_NotSupported, selectedSystem.Name);
					systemSelectionDataSet.SystemName.AddSystemNameRow(selectedSystemNameRow);
				}

				if (!string.IsNullOrEmpty(selectedSystem.Version))
				{
					if (selectedSystemNameRow != null)
					{
						// The version row is looked up by both system name and version in the
						// version table.
						string versionFilter = string.Format("{0} = '{1}' and {2} = '{3}'",
							systemSelectionDataSet.SystemVersion.nameColumn.ColumnName, selectedSystem.Name.Replace("'", "''"), systemSelectionDataSet.SystemVersion.versionColumn.ColumnName, selectedSystem.Version.Replace("'", "''"));
						rows = systemSelectionDataSet.SystemVersion.Select(versionFilter);
						if (rows.Length > 0)
						{
							selectedSystemVersionRow = rows[0] as SystemSelectionDataSet.SystemVersionRow;
						}
						else
						{
							// An unlisted version adds a blank row and then the saved version
							// marked " (not supported)". For a saved Maximo 7, the Maximo versions
							// become 4.1.1, 5.1, 5.2, 6, blank and "7 (not supported)", and 7 is
							// selected.
							systemSelectionDataSet.SystemVersion.AddSystemVersionRow(selectedSystemNameRow, string.Empty, string.Empty);
							selectedSystemVersionRow = systemSelectionDataSet.SystemVersion.AddSystemVersionRow(selectedSystemNameRow, selectedSystem.Version, selectedSystem.Version + " (not supported)");
						}
					}
				}
			}

			// The name combo box is bound through a BindingSource so that CurrentChanged can drive
			// the version filter below.
			nameSelector.DataSource = new BindingSource(systemSelectionDataSet, systemSelectionDataSet.SystemName.TableName);
			nameSelector.ValueMember = systemSelectionDataSet.SystemName.nameColumn.ColumnName;
			nameSelector.DisplayMember = systemSelectionDataSet.SystemName.descriptionColumn.ColumnName;

			// The version list is limited to the rows of the system currently chosen in nameSelector.
			// Mono's BindingSource does not follow the VersionByName relation, so a view of the versions
			// is filtered on the chosen name whenever it changes (after binding, which clears the filter).
			BindingSource nameBinding = (BindingSource)nameSelector.DataSource;
			DataView versionView = new DataView(systemSelectionDataSet.SystemVersion);
			// The "false" filter matches no rows, so the version list is empty when there is no
			// current row or the current row has a null name, such as the "none" row.
			EventHandler followName = (sender, e) => versionView.RowFilter = nameBinding.Current is DataRowView current && !(current.Row[systemSelectionDataSet.SystemName.nameColumn] is DBNull)
				? string.Format("{0} = '{1}'", systemSelectionDataSet.SystemVersion.nameColumn.ColumnName, ((string)current.Row[systemSelectionDataSet.SystemName.nameColumn]).Replace("'", "''"))
				: "false";
			nameBinding.CurrentChanged += followName;
			versionSelector.DataSource = new BindingSource(versionView, null);
			followName(null, EventArgs.Empty);
			versionSelector.ValueMember = systemSelectionDataSet.SystemVersion.versionColumn.ColumnName;
			versionSelector.DisplayMember = systemSelectionDataSet.SystemVersion.descriptionColumn.ColumnName;

			// Setting the name first moves the binding's current row and refilters the versions,
			// so the saved version is in the version list when it is selected below.
			if (selectedSystemNameRow != null)
			{
				nameSelector.SelectedValue = selectedSystemNameRow.name;
			}

			if (selectedSystemVersionRow != null)
			{
				versionSelector.SelectedValue = selectedSystemVersionRow.version;
			}
		}
		#endregion

		#region IFormPresenter<ApplicationLinkSet> Members
		/// <summary>
		/// Does nothing when already initialized. Loads the sets, gives the default name to any set
		/// without one, adds a default set if the list is empty, reselects the set named at the
		/// last Release (or index 0), and then fills the selector lists from the repository.
		/// </summary>
		void IFormPresenter<ApplicationLinkSet>.Initialize(IForm<ApplicationLinkSet> originator)
		{
			if (this.initialized) return;

			this.setEditor.Load(out this.setLoadingMessages);
			setList = this.setEditor.Set;
			if (setList == null)
			{
				setList = new List<ApplicationLinkSet>();
			}

			foreach (ApplicationLinkSet set in setList.FindAll(p => p.Name == null))
			{
				set.Name = AssetManagement_UI_Settings.ApplicationLink_Presenter_DefaultSetName;
			}

			this.EmptySetListCheckAndFix();
			this.selectedSubset = setList.FindIndex(p => p.Name == oldSelectedName);
			if (this.selectedSubset == -1)
			{
				this.selectedSubset = 0;
			}

			this.RefreshCollections();
			this.initialized = true;
		}

		/// <summary>
		/// Undoes unsaved editor changes, keeps the selected set's name for the next Initialize,
		/// and empties the set and selector lists.
		/// </summary>
		void IFormPresenter<ApplicationLinkSet>.Release(IForm<ApplicationLinkSet> originator)
		{
			if (!this.initialized) return;

			if (this.setEditor != null && this.setEditor.SetIsChanged)
			{
				this.setEditor.Undo();
			}

			oldSelectedName = setList[this.selectedSubset].Name;
			setList.Clear();
			this.ClearCollections();
			this.initialized = false;
		}

		/// <summary>
		/// Gathers the form's edits, gives the whole list to the editor, and returns the editor's
		/// verdict and messages.
		/// </summary>
		bool IFormPresenter<ApplicationLinkSet>.Validate(IForm<ApplicationLinkSet> originator, out string[] errorMessages)
		{
			if (this.setEditor == null)
			{
				throw new PresenterException(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_SetEditorIsNotExists);
			}

			this.GetUpdates();
			this.setEditor.Set = setList;
			return this.setEditor.Validate(out errorMessages);
		}

		/// <summary>
		/// Writes only when the editor reports changes; forcedRewrite is passed on to Write. This
		/// method neither gathers form edits nor assigns setList to the editor, since Validate does
		/// both. Any failure in writing or in saving the environment property to metadata becomes a
		/// PresenterException.
		/// </summary>
		void IFormPresenter<ApplicationLinkSet>.Apply(IForm<ApplicationLinkSet> originator, bool forcedRewrite)
		{
            if (this.setEditor == null)
			{
				throw new PresenterException(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_SetEditorIsNotExists);
			}

			if (this.setEditor.SetIsChanged)
			{
				try
				{
					this.setEditor.Write(forcedRewrite);
					Utilities.SaveVaultEnvironmentPropertyToMetadata(this.host, Names.Legacy.StoragePropertySetName, Names.Legacy.ConfigurationPropertyName);
				}
				catch (Exception e)
				{
					throw new PresenterException(AssetManagement_UI_Settings.ApplicationLink_Presenter_ErrMsg_CannotApplyChanges, e);
				}
			}
		}
		#endregion

		#region State properties
		/// <summary>
		/// The getter returns a copy made with the copy constructor, so changes reach setList only
		/// through the setter. The setter ignores null and a negative index.
		/// </summary>
		private ApplicationLinkSet Set
		{
			get { return new ApplicationLinkSet(setList[this.selectedSubset]); }

			set
			{
				if (value != null && this.selectedSubset >= 0) setList[this.selectedSubset] = value;
			}
		}
		#endregion

		#region Misc helpers
		/// <summary>
		/// Keeps the invariant that setList holds at least one set, adding a default-named set and
		/// selecting it when the list is empty.
		/// </summary>
		private void EmptySetListCheckAndFix()
		{
			if (setList.Count <= 0)
			{
				setList.Add(new ApplicationLinkSet(AssetManagement_UI_Settings.ApplicationLink_Presenter_DefaultSetName));
				this.selectedSubset = 0;
			}
		}

		/// <summary>
		/// Hands a copy of the selected set to the SetUpdating handlers, which write the form's
		/// values into it, then stores that copy back at the selected index.
		/// </summary>
		private void GetUpdates()
		{
			ApplicationLinkSet set = this.Set;
			this.setUpdating(set);
			this.Set = set;
		}
		#endregion

		#region Collection helper methods
		/// <summary>
		/// The environment is disposed when the using block ends, after the first three lists are
		/// filled; users come from the repository's work lists instead.
		/// </summary>
		private void RefreshCollections()
		{
			ClearCollections();
			using (BCEnvironment environment = this.host.Repository.Environment)
			{
				RefreshPropertyDefs(environment);
				RefreshDocumentTypes(environment);
				RefreshReferenceTypes(environment);
				RefreshMeridianUsers();
			}
		}

		private void ClearCollections()
		{
			PropertyDefs.Clear();
			DocumentTypes.Clear();
			ReferenceTypes.Clear();
			MeridianUsers.Clear();
		}

		/// <summary>
		/// Skips properties whose names start with _, * or %. The id uses the full name while the
		/// filter tests the short name, and the list is sorted by display text.
		/// </summary>
		private void RefreshPropertyDefs(BCEnvironment environment)
		{
			PropertyDefs.Clear();
			using (BCReadOnlyCollection<BCPropertyDef> allDocumentProperties = environment.AllDocumentProperties)
			{
				for (int i = 0; i < allDocumentProperties.Count; ++i)
				{
					using (BCPropertyDef prop = allDocumentProperties[i])
					{
						if (prop == null) continue;
						string id = prop.Name;
						if (id.StartsWith("_")
							|| id.StartsWith("*")
							|| id.StartsWith("%")) continue;
						PropertyDefs.Add(new MeridianObjectIdDisplayableItem<MeridianPropertyId>((MeridianPropertyId)prop.FullName, prop.DisplayName));
					}
				}
			}

			PropertyDefs.Sort(MeridianObjectIdDisplayableItem<MeridianPropertyId>.ComparisionByText);
		}

		private void RefreshDocumentTypes(BCEnvironment environment)
		{
			DocumentTypes.Clear();
			using (BCCollection<BCDocumentType> documentTypes = environment.DocumentTypes)
			{
				for (int i = 0; i < documentTypes.Count; ++i)
				{
					using (BCDocumentType docType = documentTypes[i])
					{
						if (docType == null) continue;
						string id = docType.Name;
						if (id.StartsWith("_")
							|| id.StartsWith("*")
							|| id.StartsWith("%")) continue;
						// Document types use their name as id, with the same prefix filter as
						// properties, and are sorted by display text.
						DocumentTypes.Add(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>((MeridianDocumentTypeId)id, docType.DisplayName));
					}
				}
			}

			DocumentTypes.Sort(MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>.ComparisionByText);
		}

		private void RefreshReferenceTypes(BCEnvironment environment)
		{
			ReferenceTypes.Clear();
			using (BCCollection<BCDocRefType> refTypes = environment.DocRefTypes)
			{
				for (int i = 0; i < refTypes.Count; ++i)
				{
					using (BCDocRefType docRefType = refTypes[i])
					{
						if (docRefType == null) continue;

						// Reference types are not filtered by prefix; their display name becomes
						// the id and their name becomes the description.
						ReferenceTypes.Add(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeDisplayId>((MeridianReferenceTypeDisplayId)docRefType.DisplayName, docRefType.Name));
					}
				}
			}

			ReferenceTypes.Sort(MeridianObjectIdDisplayableItem<MeridianReferenceTypeDisplayId>.ComparisionByText);
		}

		private void RefreshMeridianUsers()
		{
			MeridianUsers.Clear();
			using (BCReadOnlyCollection<BCWorkList> worklist = this.host.Repository.WorkLists)
			{
				for (int i = 0; i < worklist.Count; ++i)
				{
					using (BCWorkList work = worklist[i])
					{
						if (work == null) continue;

						// One entry is added per work list, with the user as id and the full name
						// as text; the list is sorted by id, not by text.
						MeridianUsers.Add(new StringDisplayableItem(work.User, work.UserFullName));
					}
				}
			}

			MeridianUsers.Sort(StringDisplayableItem.ComparisionById);
		}

		/// <summary>
		/// Builds the object type choices from the keys of maximoObjectTypes, using each key as
		/// both id and text.
		/// </summary>
		private static void RefreshApplicationObjectTypes()
		{
			ApplicationObjectTypes = new List<DisplayableItem<string>>();

			foreach (var name in maximoObjectTypes.Keys)
			{
				if (name != null)
				{
					ApplicationObjectTypes.Add(new StringDisplayableItem(name, name));
				}
			}
		}

		/// <summary>
		/// Builds the filter criteria choices from filterCriteriaList, skipping null entries and
		/// using each name as both id and text.
		/// </summary>
		private static void RefreshFilterCriterias()
		{
			FilterCriterias = new List<DisplayableItem<string>>();

			foreach (var name in filterCriteriaList)
			{
				if (name != null)
				{
					FilterCriterias.Add(new StringDisplayableItem(name, name));
				}
			}
		}
		#endregion
	}
}
