/*
 * Runs a standalone tag search for the link manager and exposes the results as document rows. On
 * each RefreshData the SearchParametersRetriever delegate supplies the current tag id,
 * description, tag type and the ids to exclude. CreateSearchQuery turns the first three into
 * property filters restricted to the tag document type, optional cached view filters are appended,
 * and the query results replace Documents. The constructor clones the repository and resolves each
 * environment object against the clone, which this presenter owns and disposes; excluded ids are
 * dropped row by row through NewRowPostProcessor.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.UICommon;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags
{
    internal class LinkManagerStandaloneSearchResultPresenter : AbstarctFragmentingDocumentSetPresenter
    {
        /// <summary>
        /// Called at the start of every refresh so the search reflects the caller's current inputs;
        /// a null exclusion set disables exclusion.
        /// </summary>
        public delegate void SearchParametersRetriever(out string tagId, out string description, out string tagType, out HashSet<string> documentIdsToBeExcluded);

        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LinkManagerStandaloneSearchResultPresenter));

        private const string DataTableName = "SearchResults";

        private readonly string currentDocumentName;
        private readonly EnvironmentSet settings;
        private readonly SearchParametersRetriever searchParametersRetriever;
        /// <summary>
        /// Replaced on every RefreshData by the retriever and read by the row post-processor set up
        /// in the constructor.
        /// </summary>
        private HashSet<string> documentIdsToBeExcluded;

        private BCRepository repository;
        private BCDocumentType tagDocumentType;
        private BCDocRefType docRefType;
        private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private BCCollection<BCPropertyFilter> navigationViewPropertyFilters;

        private List<BCDocumentType> includedDocumentTypes;
        private PresenterDataTableHolder dataTableHolder;

        private readonly DataTable dataTable = new DataTable(DataTableName);

        public LinkManagerStandaloneSearchResultPresenter(string currentDocumentName, EnvironmentSet settings, SearchParametersRetriever searchParametersRetriever
            , BCRepository repository, BCDocumentType tagDocumentType, List<BCDocumentType> includedDocumentTypes, BCDocRefType docRefType, bool useTagNavigationViewPropertyDefs)
        {
            if (String.IsNullOrEmpty(currentDocumentName)) { throw new ArgumentOutOfRangeException("currentDocumentName"); }
            if (settings == null) { throw new ArgumentNullException("settings"); }
            if (searchParametersRetriever == null) { throw new ArgumentNullException("searchParametersRetriever"); }
            if (repository == null) { throw new ArgumentNullException("repository"); }
            if (tagDocumentType == null) { throw new ArgumentNullException("tagDocumentType"); }
            if (includedDocumentTypes == null) { throw new ArgumentNullException("includedDocumentTypes"); }
            if (docRefType == null) { throw new ArgumentNullException("docRefType"); }

            this.currentDocumentName = currentDocumentName;
            this.settings = settings;
            this.searchParametersRetriever = searchParametersRetriever;

            // Working on a clone keeps this presenter's queries on its own repository instance,
            // which is why the document types and reference type below are looked up again by ID
            // in the clone's environment instead of using the objects passed in.
            this.repository = repository.Clone();
            this.tagDocumentType = this.repository.Environment.GetDocumentType(tagDocumentType.ID);
            this.includedDocumentTypes = new List<BCDocumentType>(includedDocumentTypes.Count);
            foreach (BCDocumentType docType in includedDocumentTypes)
            {
                this.includedDocumentTypes.Add(this.repository.Environment.GetDocumentType(docType.ID));
            }
            this.docRefType = this.repository.Environment.GetDocRefType(docRefType.ID);
            this.navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(settings, useTagNavigationViewPropertyDefs, this.repository.Environment);
            this.navigationViewPropertyFilters = null;
            // Settings are read before the check below; the cached view filters are loaded only
            // when IsWelvarelApwf returns true, otherwise they stay null and additional filtering
            // has no effect.
            IniSettingsHelper.GetIniSettings(this.repository );
            if(IniSettingsHelper.IsWelvarelApwf(this.repository))
            {
                this.navigationViewPropertyFilters = Utilities.GetNavigationViewPropertyFilters(settings, useTagNavigationViewPropertyDefs, this.repository.Environment);
            }
            this.dataTableHolder = new PresenterDataTableHolder(this.dataTable, this.navigationViewPropertyDefs);
            this.dataTableHolder.UnhideColumns(new[] { Names.Propeties.DisplayName.name });
            // A fetched row is dropped when its document id is in the latest exclusion set, e.g. a
            // set holding id X removes the row for X; with a null set nothing is removed.
            this.NewRowPostProcessor = (object[] fetchedRow, DataRow tableRow, out bool remove) => { remove = this.documentIdsToBeExcluded != null && this.documentIdsToBeExcluded.Contains(((IDocumentSetPresenter)this).GetDocumentIdForRow(tableRow)); };
        }

        protected override void Dispose(bool disposing)
        {
            if (!this.Disposed)
            {
                if (disposing)
                {
                    ((IDisposable)this.dataTableHolder).Dispose();
                    // Documents and the cloned repository are disposed here because this presenter
                    // created both; the IsDisposed checks keep an already disposed object from
                    // being disposed again.
                    if (this.Documents != null && !this.Documents.IsDisposed) { this.Documents.Dispose(); }
                    if (!this.repository.IsDisposed) { this.repository.Dispose(); }
                }
            }

            base.Dispose(disposing);
        }

        #region Implementation of AbstarctFragmentingDocumentSetPresenter

        protected override PresenterDataTableHolder DataTableHolder { get { return this.dataTableHolder; } }

        private bool UseAdditionalFiltering { get; set; }

        /// <summary>
        /// The flag only matters when cached filters were loaded in the constructor, and it takes
        /// effect on the next RefreshData.
        /// </summary>
        protected override void SetAdditionalFiltering(bool useAF)
        {
            UseAdditionalFiltering = useAF;
        }

        private bool IsValidFilter(BCPropertyFilter f)
        {
            var result = true;
            try
            {
                // A filter whose property display name contains this fixed text is rejected, and
                // so is one whose property throws a MeridianException while being read.
                if (f.Property.DisplayName.Contains("D*i*m*a")) { result = false; }
            }
            catch (MeridianException) { result = false; }
            return result;
        }

        protected override void RefreshData()
        {
            string tagId;
            string description;
            string tagType;
            // The exclusion set is written straight into the field so the row post-processor sees
            // it for the rows fetched below.
            searchParametersRetriever(out tagId, out description, out tagType, out this.documentIdsToBeExcluded);

            using (BCSearchQuery searchQuery = CreateSearchQuery(tagId, description, tagType, this.settings, this.repository, this.tagDocumentType))
            {
                BCCollectionBase<BCDocument> documents;
                // Cached filters are appended to the query built from the search parameters,
                // skipping any that IsValidFilter rejects.
                if (UseAdditionalFiltering && this.navigationViewPropertyFilters != null)
                {
                    // Add cached property filters 
                    foreach (BCPropertyFilter f in this.navigationViewPropertyFilters)
                    {
                        if (IsValidFilter(f))
                        {
                            searchQuery.PropertyFilters.Add(f);
                        }
                    }
                }

                // The navigation view property definitions select the values fetched for each
                // document, and results come back sorted by property value in descending order.
                documents = repository.ExecuteQuery(searchQuery, this.navigationViewPropertyDefs
                       , SortKind.PropertyValueDescending);
                // The previous result set is disposed before being replaced, and a null or empty
                // result is stored as null rather than as an empty collection.
                if (this.Documents != null) { this.Documents.Dispose(); }
                this.Documents = documents != null && documents.Count > 0 ? documents : null;
            }
        }

        /// <summary>
        /// Tag id, description and tag type filters are added only for non-empty inputs, then the
        /// document type restriction is always added. Each configured-property lookup throws
        /// AssetManagementException with a localized message when the setting is missing or names
        /// an unknown property, so no partly built query is returned.
        /// </summary>
        private static BCSearchQuery CreateSearchQuery(string tagId, string description, string tagType, EnvironmentSet workSettings, BCRepository workRepository, BCDocumentType workTagDocumentType)
        {
            if (workSettings == null) { throw new ArgumentNullException("settings"); }

            // Create search query
            BCSearchQuery searchQuery = workRepository.NewSearchQuery();
            searchQuery.ShowOutOfScopeDocs = true;

            // Add filter based on tag id
            if (!String.IsNullOrEmpty(tagId))
            {
                BCPropertyFilter tagIdFilter = searchQuery.NewPropertyFilter();

                // Wildcards select pattern matching: P-10* or P-1?0 use Like, while P-10 without ?
                // or * is matched with Contains.
                tagIdFilter.Operator = tagId.Contains('?') || tagId.Contains('*') ? OperatorKind.Like : OperatorKind.Contains;
                tagIdFilter.Value = tagId;

                // The id property setting is checked only once a tag id was actually entered, so
                // an empty tag id never requires it.
                if (workSettings.tagSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.tagSet.idProperty))
                {
                    throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_ObjectNumberPropertyIsNotSelected);
                }
                Settings.Common.MeridianPropertyId tagIDPropertyName = workSettings.tagSet.idProperty;
                tagIdFilter.Property = Utilities.GetPropertyDefByName(tagIDPropertyName, workRepository.Environment);
                if (tagIdFilter.Property == null)
                {
                    throw new AssetManagementException(String.Format(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound, (string)tagIDPropertyName));
                }
            }

            // Add filter based on tag description
            if (!String.IsNullOrEmpty(description))
            {
                // A missing tag settings section or an unset globalSearchScope counts as false, so
                // the description must then be searched in the configured description property.
                var globalSearchScope = workSettings.tagSet != null ? workSettings.tagSet.globalSearchScope.GetValueOrDefault() : false;
                BCPropertyDef descPropDef;
                if (globalSearchScope)
                {
                    // With global scope no property is set on the description filters, and the
                    // description property setting is not needed.
                    descPropDef = null;
                }
                else
                {
                    if (workSettings.tagSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.tagSet.descriptionProperty))
                    {
                        throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_ObjectDescriptionPropertyIsNotSelected);
                    }
                    Settings.Common.MeridianPropertyId descriptionPropertyName = workSettings.tagSet.descriptionProperty;
                    descPropDef = Utilities.GetPropertyDefByName(descriptionPropertyName, workRepository.Environment);
                    if (descPropDef == null)
                    {
                        throw new AssetManagementException(String.Format(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound, (string)descriptionPropertyName));
                    }
                }

                // The split is case-insensitive on AND with a single whitespace character on each
                // side: 'pump and motor' yields 'pump' and 'motor' as two Contains values, while
                // 'brand new' stays whole.
                foreach (var descSearchString in Regex.Split(description, @"\sAND\s", RegexOptions.IgnoreCase))
                {
                    var descFilter = searchQuery.NewPropertyFilter();
                    if (!globalSearchScope) { descFilter.Property = descPropDef; }
                    descFilter.Operator = OperatorKind.Contains;
                    descFilter.Value = descSearchString;
                }
            }

            // Add filter based on tag type
            if (!String.IsNullOrEmpty(tagType))
            {
                // As with the other inputs, the indication property is required only when a tag
                // type was entered.
                if (workSettings.tagSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.tagSet.objectIndicationProperty))
                {
                    throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_ObjectIndicationPropertyIsNotSelected);
                }
                BCPropertyDef tagTypePropDef = Utilities.GetPropertyDefByName(workSettings.tagSet.objectIndicationProperty, workRepository.Environment);
                if (tagTypePropDef == null)
                {
                    throw new AssetManagementException(String.Format(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound, (string)workSettings.tagSet.objectIndicationProperty));
                }

                BCPropertyFilter tagTypeFilter = searchQuery.NewPropertyFilter();
                tagTypeFilter.Property = tagTypePropDef;
                tagTypeFilter.Operator = OperatorKind.Contains;
                tagTypeFilter.Value = tagType;
            }

            // Restrict to documents of the tag type.
            var dt = workTagDocumentType;
            // A null tag document type is reported with its own message instead of building a
            // query without a type restriction.
            if (dt == null)
            {
                throw new AssetManagementException(AssetManagement_UI_Tags.LinkManagerSearchResultPresenter_ErrorMessage_ObjectDocumentTypeIsNotSelected);
            }
            searchQuery.DocumentTypeFilters.Add(dt);

            return searchQuery;
        }
        #endregion
    }
}
