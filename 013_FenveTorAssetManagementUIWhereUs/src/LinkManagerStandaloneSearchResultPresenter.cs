/*
 * Runs a document search in its own cloned repository from parameters supplied by a callback, and
 * exposes the results to a fragmenting document-set presenter base. The constructor validates its
 * inputs, clones the repository and re-resolves every document type and reference type by ID in
 * the clone's environment. It then loads the navigation-view property definitions, plus property
 * filters when an ini-based check allows them. On each RefreshData the callback returns name,
 * description, type name and excluded IDs. CreateSearchQuery turns the first three into property
 * and type filters, and the query results replace the previous Documents. As each row is added,
 * PostprocessRow drops the rows whose document ID is in the excluded set.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text.RegularExpressions;

using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    internal class LinkManagerStandaloneSearchResultPresenter : AbstarctFragmentingDocumentSetPresenter
    {
        private const string DataTableName = "SearchResults";

        /// <summary>
        /// Invoked at the start of every refresh, so it can return the values currently entered by
        /// the user; any out value may be null or empty, and an empty string turns off that part of
        /// the search.
        /// </summary>
        public delegate void SearchParametersRetriever(
            out string documentName,
            out string description,
            out string documentTypeDisplayName,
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
            if (string.IsNullOrEmpty(currentDocumentName))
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

            // The presenter works on its own clone, which it disposes in Dispose. The tag type,
            // included types and reference type are looked up again by ID so that every object it
            // uses belongs to the clone's environment.
            this.repository = repository.Clone();
            this.tagDocumentType = this.repository.Environment.GetDocumentType(tagDocumentType.ID);

            this.includedDocumentTypes = new List<BCDocumentType>(includedDocumentTypes.Count);
            foreach (var includedDocumentType in includedDocumentTypes)
            {
                this.includedDocumentTypes.Add(this.repository.Environment.GetDocumentType(includedDocumentType.ID));
            }

            this.docRefType = this.repository.Environment.GetDocRefType(docRefType.ID);
            this.navigationViewPropertyDefs = Models.Utilities.GetNavigationViewPropertyDefs(settings, useTagNavigationViewPropertyDefs, this.repository.Environment);
            this.navigationViewPropertyFilters = null;

            // The ini settings are loaded for the clone before the check below; the additional
            // filters stay null unless that check succeeds.
            IniSettingsHelper.GetIniSettings(this.repository);
            if (IniSettingsHelper.IsWelvarelApwf(this.repository))
            {
                this.navigationViewPropertyFilters = Models.Utilities.GetNavigationViewPropertyFilters(settings, useTagNavigationViewPropertyDefs, this.repository.Environment);
            }


            this.dataTableHolder = new PresenterDataTableHolder(this.dataTable, this.navigationViewPropertyDefs);
            this.dataTableHolder.UnhideColumns(new List<string>
            {
                AssetManagement.Common.Names.Propeties.DisplayName.name
            });

            // The base presenter calls this for each new row, which is how the excluded IDs take
            // effect.
            this.NewRowPostProcessor = this.PostprocessRow;
        }

        protected override void Dispose(bool disposing)
        {
            if (!this.Disposed)
            {
                if (disposing)
                {
                    ((IDisposable)this.dataTableHolder).Dispose();
                    if (!object.Equals(this.Documents, null) && !this.Documents.IsDisposed)
                    {
                        this.Documents.Dispose();
                    }
                    // The cloned repository is owned here, so it is disposed, unlike the caller's
                    // objects; the IsDisposed checks stop a second disposal.
                    if (!this.repository.IsDisposed)
                    {
                        this.repository.Dispose();
                    }
                }
            }

            base.Dispose(disposing);
        }

        protected override PresenterDataTableHolder DataTableHolder
        {
            get { return this.dataTableHolder; }
        }

        private readonly string currentDocumentName;

        private readonly EnvironmentSet settings;

        private readonly SearchParametersRetriever searchParametersRetriever;

        /// <summary>
        /// Set by the base through SetAdditionalFiltering; read only in RefreshData.
        /// </summary>
        private bool UseAdditionalFiltering { get; set; }

        /// <summary>
        /// Replaced on every refresh by the callback and read by PostprocessRow; when it is null,
        /// no rows are removed.
        /// </summary>
        private HashSet<string> documentIdsToBeExcluded;

        private BCRepository repository;

        private BCDocumentType tagDocumentType;

        private BCDocRefType docRefType;

        private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private BCCollection<BCPropertyFilter> navigationViewPropertyFilters;

        private List<BCDocumentType> includedDocumentTypes;

        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LinkManagerStandaloneSearchResultPresenter));

        private readonly DataTable dataTable = new DataTable(DataTableName);

        private PresenterDataTableHolder dataTableHolder;

        protected override void SetAdditionalFiltering(bool useAF)
        {
            this.UseAdditionalFiltering = useAF;
        }

        /// <summary>
        /// Rejects a filter whose property display name contains a fixed literal substring, or
        /// whose property access throws a MeridianException; string.Contains does an ordinal match,
        /// so the asterisks in the text count as plain characters.
        /// </summary>
        private bool IsValidFilter(BCPropertyFilter f)
        {
            bool ret = true;
            try
            {
                if(f.Property.DisplayName.Contains("J*a*n*e"))
                {
                    ret = false;
                }
            }
            catch(MeridianException)
            {
                ret = false;
            }
            return ret;
        }

        protected override void RefreshData()
        {
            string documentName;
            string description;
            string documentTypeName;
            // Writing straight into the field means the exclusion set in force always belongs to
            // the same refresh as the query results.
            this.searchParametersRetriever(out documentName, out description, out documentTypeName, out this.documentIdsToBeExcluded);

            using (var searchQuery = LinkManagerStandaloneSearchResultPresenter.CreateSearchQuery(documentName, description, documentTypeName, this.settings, this.repository, this.includedDocumentTypes, this.tagDocumentType))
            {
                // Both conditions are needed: the flag can be on while the filters are still null
                // because the constructor's check failed.
                if (this.UseAdditionalFiltering && this.navigationViewPropertyFilters != null)
                {
                    foreach (BCPropertyFilter navigationViewPropertyFilter in this.navigationViewPropertyFilters)
                    {
                        if (IsValidFilter(navigationViewPropertyFilter))
                        {
                            searchQuery.PropertyFilters.Add(navigationViewPropertyFilter);
                        }
                    }
                }
                var documents = this.repository.ExecuteQuery(searchQuery, this.navigationViewPropertyDefs, SortKind.skAscending);
                // The old result set is disposed only after the new query has run, so if
                // ExecuteQuery throws, the previous Documents stay in place.
                if (!object.Equals(this.Documents, null))
                {
                    this.Documents.Dispose();
                }
                // An empty result is stored as null, the same as no result.
                this.Documents = (!object.Equals(documents, null) && documents.Count > 0) ? documents : null;
            }
        }

        private static BCSearchQuery CreateSearchQuery(
            string documentName,
            string description,
            string documentTypeName,
            EnvironmentSet workSettings,
            BCRepository workRepository,
            List<BCDocumentType> workIncludedDocumentTypes,
            BCDocumentType workTagDocumentType)
        {
            if (workSettings == null)
            {
                throw new ArgumentNullException("settings");
            }

            var searchQuery = workRepository.NewSearchQuery();
            // Search results also include documents that fall outside the current scope.
            searchQuery.ShowOutOfScopeDocs = true;

            if (!string.IsNullOrEmpty(documentName))
            {
                var propertyFilter = searchQuery.NewPropertyFilter();
                // A wildcard character picks the wildcard operator: "PUMP*" or "V?-01" gives
                // koWithWildcard, while "PUMP-01" gives koEqual.
                propertyFilter.Operator = (documentName.Contains("?") || documentName.Contains("*")) ? OperatorKind.koWithWildcard : OperatorKind.koEqual;
                propertyFilter.Value = documentName;
                // The name filter always targets the display name property of the common property
                // set, and a missing definition stops the search with an exception.
                propertyFilter.Property = workRepository.Environment.PropertySets["CommonPropertySet"]
                    .GetPropertyDefWithName(AssetManagement.Common.Names.Propeties.DisplayName.name);
                if (object.Equals(propertyFilter.Property, null))
                {
                    throw new AssetManagementException(string.Format(
                        AssetManagement_UI_WhereUsed.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound,
                        AssetManagement.Common.Names.Propeties.DisplayName.name));
                }
            }

            if (!string.IsNullOrEmpty(description))
            {
                // A missing documentSet or a null globalSearchScope counts as false. In global
                // scope no description property is resolved and the filters below are left without
                // a property.
                bool globalSearchScope = (!object.Equals(workSettings.documentSet, null) && workSettings.documentSet.globalSearchScope.GetValueOrDefault());
                BCPropertyDef descriptionPropertyDef;
                if (globalSearchScope)
                {
                    descriptionPropertyDef = null;
                }
                else
                {
                    // Outside global scope a configured and resolvable description property is
                    // required; without it, any description input raises an error.
                    if (object.Equals(workSettings.documentSet, null) || Settings.Common.MeridianObjectId.IsNullOrEmpty(workSettings.documentSet.descriptionProperty))
                    {
                        throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerSearchResultPresenter_ErrorMessage_DocumentDescriptionPropertyIsNotSelected);
                    }
                    var propertyDefIdentifier = workSettings.documentSet.descriptionProperty;
                    descriptionPropertyDef = Models.Utilities.GetPropertyDefByName(propertyDefIdentifier, workRepository.Environment);
                    if (object.Equals(descriptionPropertyDef, null))
                    {
                        throw new AssetManagementException(string.Format(AssetManagement_UI_WhereUsed.LinkManagerSearchResultPresenter_ErrorMessage_PropertyDefinitionIsNotFound, (string)propertyDefIdentifier));
                    }
                }
                // The description is split on the word AND, in any letter case, with whitespace on
                // both sides: "valve and pump" gives "valve" and "pump", each its own equality
                // filter, while "valveANDpump" stays one word.
                string[] words = Regex.Split(description, @"\sAND\s", RegexOptions.IgnoreCase);
                foreach (var word in words)
                {
                    var propertyFilter = searchQuery.NewPropertyFilter();
                    
                    if (!(globalSearchScope))
                    {
                        propertyFilter.Property = descriptionPropertyDef;
                    }
                    propertyFilter.Operator = OperatorKind.koEqual;
                    propertyFilter.Value = word;
                }


            }

            if (!string.IsNullOrEmpty(documentTypeName))
            {
                // The type name must match a display name exactly, ordinal and case-sensitive;
                // only the first match is added.
                foreach (var includedDocumentType in workIncludedDocumentTypes)
                {
                    if (documentTypeName.Equals(includedDocumentType.DisplayName, StringComparison.Ordinal))
                    {
                        searchQuery.DocumentTypeFilters.Add(includedDocumentType);
                        break;
                    }
                }

                // A type name that matches none of the included types is an error, not an empty
                // result.
                if (searchQuery.DocumentTypeFilters.Count <= 0)
                {
                    throw new AssetManagementException(AssetManagement_UI_WhereUsed.LinkManagerSearchResultPresenter_ErrorMessage_ThereIsNoOneDocumentType);
                }
            }
            else
            {
                // With no type name, the search covers all included types.
                foreach (var includedDocumentType in workIncludedDocumentTypes)
                {
                    searchQuery.DocumentTypeFilters.Add(includedDocumentType);
                }
            }

            return searchQuery;
        }

        private void PostprocessRow(object[] fetchedRow, DataRow tableRow, out bool remove)
        {
            // The row's document ID comes from the explicit IDocumentSetPresenter implementation;
            // a row is removed only if that ID is in the set taken at the last refresh.
            remove = this.documentIdsToBeExcluded != null && this.documentIdsToBeExcluded.Contains(((IDocumentSetPresenter)this).GetDocumentIdForRow(tableRow));
        }

    }
}
