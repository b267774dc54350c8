/*
 * Runs a tag search against the repository and exposes the matching documents through the
 * fragmenting document-set presenter base class. The constructor resolves the tag document type
 * and the navigation-view property definitions from the settings, throwing if either is missing,
 * and wraps the result table for display. Each RefreshData pulls the tag id, description and type
 * from the supplied callback, builds a query in CreateSearchQuery and replaces Documents with the
 * result, disposing the previous set. Dispose releases the table holder, the current results and
 * the resolved definitions before deferring to the base class.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Server;
using log4net;
using Utilities = FenveTor.AssetManagement.Models.Utilities;
using Names = FenveTor.AssetManagement.Common.Names;

namespace FenveTor.AssetManagement.UI.Tags
{
    internal class TagsSmartSearchResultPresenter : AbstarctFragmentingDocumentSetPresenter
    {
        private static readonly ILog logger = LogManager.GetLogger(typeof (TagsSmartSearchResultPresenter));
        /// <summary>
        /// Called on every refresh to read the current search inputs; a null or empty out value
        /// leaves that criterion out of the query.
        /// </summary>
        public delegate void SearchParametersRetriever(out string tagId, out string description, out string tagType);

        private BCRepository repository;
        private readonly BCDocumentType tagDocumentType;
        private readonly BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private readonly EnvironmentSet settings;
        private readonly SearchParametersRetriever searchParametersRetriever;

        private readonly List<BCDocumentType> includedDocumentTypes;
        private readonly DataTable dataTable = new DataTable("SearchResults");
        private readonly PresenterDataTableHolder dataTableHolder;

        public TagsSmartSearchResultPresenter(BCRepository repository, EnvironmentSet settings, SearchParametersRetriever searchParametersRetriever)
        {
            if (repository == null)
                throw new ArgumentNullException("repository");
            if (settings == null)
                throw new ArgumentNullException("settings");
            if (searchParametersRetriever == null)
                throw new ArgumentNullException("searchParametersRetriever");

            this.repository = repository;

            tagDocumentType = Utilities.GetTagDocumentType(settings, this.repository.Environment);
            if (tagDocumentType == null)
                throw new AssetManagementException("Object document type is not defined.");
            // The list holds the same instance as tagDocumentType, so Dispose relies on the
            // IsDisposed checks to avoid disposing it twice.
            this.includedDocumentTypes = new List<BCDocumentType>(1) {tagDocumentType};

            navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(settings, true,
                this.repository.Environment);
            if (navigationViewPropertyDefs == null)
                throw new AssetManagementException("Navigation view is not defined.");

            this.settings = settings;
            this.searchParametersRetriever = searchParametersRetriever;
            dataTableHolder = new PresenterDataTableHolder(dataTable, navigationViewPropertyDefs);
            dataTableHolder.UnhideColumns(new[] { Names.Propeties.DisplayName.name });
        }

        protected override void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    ((IDisposable)dataTableHolder).Dispose();

                    if (Documents != null && !Documents.IsDisposed)
                        Documents.Dispose();

                    if (tagDocumentType != null && !tagDocumentType.IsDisposed)
                        tagDocumentType.Dispose();

                    if (navigationViewPropertyDefs != null && !navigationViewPropertyDefs.IsDisposed)
                        navigationViewPropertyDefs.Dispose();

                    // The first entry is tagDocumentType, which is already disposed a few lines
                    // above, so the IsDisposed check skips it here.
                    for (int index = 0; index < includedDocumentTypes.Count; index++)
                    {
                        var includedDocumentType = includedDocumentTypes[index];
                        if (includedDocumentType != null && !includedDocumentType.IsDisposed)
                            includedDocumentType.Dispose();
                    }

                    // After this, RefreshData and CreateSearchQuery would fail on the null
                    // repository, so the presenter must not be refreshed once disposed.
                    this.repository = null;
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
            string tagId;
            string description;
            string tagType;
            // The inputs are read fresh on each refresh rather than cached, so every refresh sees
            // the caller's latest values.
            searchParametersRetriever(out tagId, out description, out tagType);

            using (var searchQuery = CreateSearchQuery(tagId, description, tagType))
            {
                // Each returned document carries the navigation-view property values, ordered by
                // page order.
                var searchResult = repository.ExecuteQuery(searchQuery, navigationViewPropertyDefs, SortKind.skPageOrder);
                // The previous result set is released before any new value is assigned, whether or
                // not the new search found anything.
                if (Documents != null && !Documents.IsDisposed)
                    Documents.Dispose();
                // An empty or missing result leaves Documents null, so consumers see no set at all
                // rather than an empty one.
                if (searchResult == null || searchResult.Count == 0)
                {
                    Documents = null;
                }
                else
                {
                    Documents = searchResult;
                }
            }
        }

        private BCSearchQuery CreateSearchQuery(string tagId, string description, string tagType)
        {
            if (settings == null)
                throw new ArgumentNullException("settings");

            var query = repository.NewSearchQuery();
            query.ShowOutOfScopeDocs = true;

            if (!string.IsNullOrEmpty(tagId))
            {
                var propertyFilter = query.NewPropertyFilter();
                // A wildcard switches the match to a pattern match: "P-10*" uses okLike, while
                // "P-10" uses okContains and matches any id containing that text.
                propertyFilter.Operator = (tagId.Contains('?') || tagId.Contains('*')) ? OperatorKind.okLike : OperatorKind.okContains;
                propertyFilter.Value = tagId;

                // The id filter is already attached to the query, so a missing id-property setting
                // throws instead of leaving a filter with no property.
                if (settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(settings.tagSet.idProperty))
                    throw new AssetManagementException();
                var propertyId = settings.tagSet.idProperty;
                propertyFilter.Property = Utilities.GetPropertyDefByName(propertyId, repository.Environment);
                if (propertyFilter.Property == null)
                    throw new AssetManagementException();
            }

            if (!string.IsNullOrEmpty(description))
            {
                BCPropertyDef descPropertyDef;

                // A missing tagSet or a null globalSearchScope both count as false, so the
                // description property is required unless global search is explicitly on.
                var globalSearch = settings.tagSet != null ? settings.tagSet.globalSearchScope ?? false : false;
                if (globalSearch)
                {
                    // With global search, no property is resolved, and the phrase filters below
                    // are left without a property.
                    descPropertyDef = null;
                }
                else
                {
                    if (settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(settings.tagSet.descriptionProperty))
                        throw new AssetManagementException();
                    descPropertyDef = Utilities.GetPropertyDefByName(settings.tagSet.descriptionProperty, repository.Environment);
                    if (descPropertyDef == null)
                        throw new AssetManagementException();
                }

                // The description splits on the word AND, matched case-insensitively and only with
                // whitespace on both sides. For example, "pump and valve" yields "pump" and
                // "valve", each becoming its own contains filter, while "pumpANDvalve" stays one
                // phrase.
                var phrases = Regex.Split(description, @"\sAND\s", RegexOptions.IgnoreCase);
                foreach (string phrase in phrases)
                {
                    var propertyFilter = query.NewPropertyFilter();
                    if (!globalSearch)
                        propertyFilter.Property = descPropertyDef;
                    propertyFilter.Operator = OperatorKind.okContains;
                    propertyFilter.Value = phrase;
                }
            }


            // An empty type or "*" means any type, so no type filter is added.
            if (!string.IsNullOrEmpty(tagType) && !tagType.Equals("*", StringComparison.OrdinalIgnoreCase))
            {
                BCPropertyDef propertyDef;

                // As with the id and description filters, a type filter requires its configured
                // property and throws when the setting or its definition is missing.
                if (settings.tagSet == null || MeridianObjectId.IsNullOrEmpty(settings.tagSet.objectIndicationProperty))
                    throw new AssetManagementException();
                propertyDef = Utilities.GetPropertyDefByName(settings.tagSet.objectIndicationProperty, repository.Environment);
                if (propertyDef == null)
                    throw new AssetManagementException();
                var propertyFilter = query.NewPropertyFilter();
                propertyFilter.Property = propertyDef;
                propertyFilter.Operator = OperatorKind.okContains;
                propertyFilter.Value = tagType;
            }

            var documentType = tagDocumentType;
            if (documentType == null)
                throw new AssetManagementException();
            // The query is always limited to the tag document type, whatever other criteria were
            // given; with no criteria, it returns every tag document.
            query.DocumentTypeFilters.Add(documentType);

            return query;
        }
    }
}
