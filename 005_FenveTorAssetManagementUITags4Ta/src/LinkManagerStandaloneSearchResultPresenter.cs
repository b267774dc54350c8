/*
 * Runs a standalone search for tag documents and presents the results as a table, leaving out rows
 * for documents the caller wants excluded. The constructor clones the repository and looks up
 * every document type, reference type and property definition again from the clone, so the
 * presenter owns that clone and disposes it. Each RefreshData call first asks the retriever
 * delegate for the current tag id, description, tag type and exclusion set. It then builds a query
 * with CreateSearchQuery and swaps the old document set for the new result. Each fetched row then
 * passes through FilterDocumentSet.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags4Tag
{
	internal class LinkManagerStandaloneSearchResultPresenter : AbstarctFragmentingDocumentSetPresenter
	{
		private static readonly ILog logger = LogManager.GetLogger(typeof(LinkManagerStandaloneSearchResultPresenter));

		/// <summary>
		/// Backing table for the search results; the PresenterDataTableHolder built in the
		/// constructor wraps it.
		/// </summary>
		private readonly DataTable dataTable = new DataTable("SearchResults");

		private readonly string currentDocumentName;
		private readonly EnvironmentSet settings;
		private readonly SearchParametersRetriever searchParametersRetriever;

		/// <summary>
		/// Replaced on every RefreshData by the retriever delegate; FilterDocumentSet reads it
		/// while rows are fetched.
		/// </summary>
		private HashSet<string> documentIdsToBeExcluded;

		private BCRepository repository;
		private BCDocumentType tagDocumentType;
		private BCDocRefType docRefType;
		private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
		private List<BCDocumentType> includedDocumentTypes;
		private PresenterDataTableHolder dataTableHolder;

		/// <summary>
		/// Called at the start of each refresh so the presenter always searches with the caller's
		/// current input rather than values fixed at construction.
		/// </summary>
		public delegate void SearchParametersRetriever(
			out string tagId,
			out string description,
			out string tagType,
			out HashSet<string> documentIdsToBeExcluded);

		public LinkManagerStandaloneSearchResultPresenter(
			string currentDocumentName,
			EnvironmentSet settings,
			SearchParametersRetriever searchParametersRetriever,
			BCRepository repository,
			BCDocumentType tagDocumentType,
			List<BCDocumentType> includedDocumentTypes,
			BCDocRefType docRefType,
			bool useTagNavigationViewPropertyDefs)
		{
			if (String.IsNullOrEmpty(currentDocumentName))
			{
				throw new ArgumentOutOfRangeException("currentDocumentName");
			}
			if (settings == null)
			{
				throw new ArgumentNullException("settings");
			}
			if (searchParametersRetriever == null)
			{
				throw new ArgumentNullException("searchParametersRetriever");
			}
			if (repository == null)
			{
				throw new ArgumentNullException("repository");
			}
			if (tagDocumentType == null)
			{
				throw new ArgumentNullException("tagDocumentType");
			}
			if (includedDocumentTypes == null)
			{
				throw new ArgumentNullException("includedDocumentTypes");
			}
			if (docRefType == null)
			{
				throw new ArgumentNullException("docRefType");
			}

			this.currentDocumentName = currentDocumentName;
			this.settings = settings;
			this.searchParametersRetriever = searchParametersRetriever;

			// Work on a clone so refreshes do not disturb the caller's repository; this object
			// disposes the clone in Dispose.
			this.repository = repository.Clone();
			// Types are resolved again by ID so that they belong to the cloned repository's
			// environment and not to the one passed in.
			this.tagDocumentType = this.repository.Environment.GetDocumentType(tagDocumentType.ID);
			this.includedDocumentTypes = new List<BCDocumentType>(includedDocumentTypes.Count);
			foreach (var docType in includedDocumentTypes)
			{
				this.includedDocumentTypes.Add(this.repository.Environment.GetDocumentType(docType.ID));
			}
			this.docRefType = this.repository.Environment.GetDocRefType(docRefType.ID);

			navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(
				settings,
				useTagNavigationViewPropertyDefs,
				this.repository.Environment);

			dataTableHolder = new PresenterDataTableHolder(dataTable, navigationViewPropertyDefs);
			dataTableHolder.UnhideColumns(new[] { Common.Names.Propeties.DisplayName.name });
			// Every new row is checked against the exclusion set, which lets FilterDocumentSet
			// drop documents the caller listed.
			NewRowPostProcessor = FilterDocumentSet;
		}

		protected override void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				if (disposing)
				{
					((IDisposable)dataTableHolder).Dispose();

					// Documents may be null after a search with no hits, so it is checked before
					// disposing.
					if (Documents != null && !Documents.IsDisposed)
					{
						Documents.Dispose();
					}
					if (!repository.IsDisposed)
					{
						repository.Dispose();
					}
				}
			}
			base.Dispose(disposing);
		}

		protected override PresenterDataTableHolder DataTableHolder
		{
			get { return dataTableHolder; }
		}

		private bool UseAdditionalFiltering { get; set; }

		protected override void SetAdditionalFiltering(bool useAF)
		{
			UseAdditionalFiltering = useAF;
		}

		protected override void RefreshData()
		{
            // Set only when an object category property name is configured and that property's
            // DataType equals "Collection", ignoring case; that property's values are then fetched
            // as an extra column.
            bool addCollection = false;
			// The exclusion set is stored in a field rather than a local, because
			// FilterDocumentSet uses it later while the result rows are built.
			searchParametersRetriever(out string tagId, out string description, out string tagType, out documentIdsToBeExcluded);
            if (settings.tagSet.ObjectCategoryProperty!=null&& !string.IsNullOrEmpty(settings.tagSet.ObjectCategoryProperty.value))
            {
                if (string.Equals(repository.GetPropertyDef(settings.tagSet.ObjectCategoryProperty.value).DataType, "Collection", StringComparison.InvariantCultureIgnoreCase))
                {
                    addCollection = true;
                }
            }

			// Refreshes the cloned repository before the query so the search sees current server
			// data.
			repository.Refresh();

			using (var searchQuery = CreateSearchQuery(tagId, description, tagType, settings, repository, tagDocumentType))
			{
                var navigationViewPropertyCollection = navigationViewPropertyDefs;
                if (addCollection)
                {
                    // A new collection is built so that the shared navigationViewPropertyDefs is
                    // never changed; without the copy, each refresh would add the category
                    // property to it once more.
                    navigationViewPropertyCollection = repository.NewPropertyDefCollection();
                    foreach(BCPropertyDef prop in navigationViewPropertyDefs)
                    {
                        navigationViewPropertyCollection.Add(prop);
                    }
                    navigationViewPropertyCollection.Add(repository.GetPropertyDef(settings.tagSet.ObjectCategoryProperty.value));
                }
                var queryResult = repository.ExecuteQuery(
                    searchQuery,
                    navigationViewPropertyCollection,
                    SortKind.UseNavigationViewSortKind);

				// The previous result set is disposed before it is replaced; a result with zero
				// documents is stored as null, not as an empty set.
				Documents?.Dispose();
				Documents = queryResult != null && (queryResult.Count > 0)
					? queryResult
					: null;
			}
		}

		/// <summary>
		/// Builds one search query restricted to the tag document type, with filters only for the
		/// parameters that are non-empty. A settings error is thrown only when the matching
		/// parameter is given, so a search by tag type alone does not need an id property to be
		/// configured.
		/// </summary>
		private static BCSearchQuery CreateSearchQuery(
			string tagId, string description,
			string tagType,
			EnvironmentSet workSettings, BCRepository workRepository, BCDocumentType workTagDocumentType)
		{
			if (workSettings == null)
			{
				throw new ArgumentNullException("settings");
			}

			var query = workRepository.NewSearchQuery();
			query.ShowOutOfScopeDocs = true;

			if (!String.IsNullOrEmpty(tagId))
			{
				var propertyFilter = query.NewPropertyFilter();
				// A '?' or '*' anywhere in the id switches the match to Like; for example "P-10*"
				// uses oLike, while "P-101" uses oEqual.
				propertyFilter.Operator = tagId.Contains('?') || tagId.Contains('*')
					? OperatorKind.oLike
					: OperatorKind.oEqual;
				propertyFilter.Value = tagId;

				if (workSettings.tagSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.tagSet.idProperty))
				{
					throw new AssetManagementException(
						AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_ObjectNumberPropertyIsNotSelected);
				}
				var propertyId = workSettings.tagSet.idProperty;
				propertyFilter.Property = Utilities.GetPropertyDefByName(propertyId, workRepository.Environment);
				if (propertyFilter.Property == null)
				{
					throw new AssetManagementException(String.Format(AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound,
						(String)propertyId));
				}
			}

			if (!String.IsNullOrEmpty(description))
			{
				// With a global search scope, the description filters get no property, so they are
				// not bound to the description property.
				bool globalSearchScope = (workSettings.tagSet != null)
					? workSettings.tagSet.globalSearchScope.GetValueOrDefault()
					: false;
				BCPropertyDef propertyDef;
				if (globalSearchScope)
				{
					propertyDef = null;
				}
				else
				{
					if (workSettings.tagSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.tagSet.descriptionProperty))
					{
						throw new AssetManagementException(
							AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_ObjectDescriptionPropertyIsNotSelected);
					}
					var propertyId = workSettings.tagSet.descriptionProperty;
					propertyDef = Utilities.GetPropertyDefByName(propertyId, workRepository.Environment);
					if (propertyDef == null)
					{
						throw new AssetManagementException(String.Format(AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound,
							(String)propertyId));
					}
				}

				// The description is split on the word AND with whitespace on both sides, ignoring
				// case; for example "pump and valve" gives "pump" and "valve", and one equality
				// filter is created for each part. Text without such a separator stays a single
				// filter.
				string[] words = Regex.Split(description, @"\sAND\s", RegexOptions.IgnoreCase);
				foreach (string word in words)
				{
					var propertyFilter = query.NewPropertyFilter();
					if (!globalSearchScope)
					{
						propertyFilter.Property = propertyDef;
					}
					propertyFilter.Operator = OperatorKind.oEqual;
					propertyFilter.Value = word;
				}
			}

			if (!String.IsNullOrEmpty(tagType))
			{
				if (workSettings.tagSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.tagSet.objectIndicationProperty))
				{
					throw new AssetManagementException(
						AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_ObjectIndicationPropertyIsNotSelected);
				}
				// The tag type is matched exactly against the object indication property; it has
				// no wildcard handling, unlike the tag id.
				BCPropertyDef propertyDef = workSettings.tagSet.objectIndicationProperty != null
					? Utilities.GetPropertyDefByName(workSettings.tagSet.objectIndicationProperty, workRepository.Environment)
					: null;
				if (propertyDef == null)
				{
					throw new AssetManagementException(String.Format(AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound,
						(String)workSettings.tagSet.objectIndicationProperty));
				}

				var propertyFilter = query.NewPropertyFilter();
				propertyFilter.Property = propertyDef;
				propertyFilter.Operator = OperatorKind.oEqual;
				propertyFilter.Value = tagType;
			}

			var docType = workTagDocumentType;
			if (docType == null)
			{
				throw new AssetManagementException(
					AssetManagement.UI.Tags4Tag.AssetManagement_UI_Tags4Tag.LinkManagerSearchResultPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);
			}
			// The document type filter is added whatever the parameters are, so an empty search
			// still returns only tag documents.
			query.DocumentTypeFilters.Add(docType);

			return query;
		}

		private void FilterDocumentSet(
			object[] fetchedRow,
			DataRow tableRow,
			out bool remove)
		{
			// A row is removed only when an exclusion set exists and contains the row's document
			// id; when the set is null, every row is kept.
			remove = documentIdsToBeExcluded != null &&
					 documentIdsToBeExcluded.Contains(((IDocumentSetPresenter)this).GetDocumentIdForRow(tableRow));
		}
	}
}
