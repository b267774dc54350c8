/*
 * Backs a tag search form. It loads settings-driven lookup data from the repository: the
 * navigation view property definitions, the tag document type and the distinct values of the
 * object indication property. The result presenter gets ProvideSearchParameters as a callback, so
 * it reads the three search strings the form has set through the interface properties each time
 * the callback runs. GetObjectIndicationPropertyValues turns the stored values into a sorted list
 * with "*" first. Disposing releases the property definitions, the document types and the result
 * presenter.
 */
using System;
using System.Collections.Generic;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Server;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags
{
    internal class TagsSmartSearchFormPresenter : ITagsSmartSearchFormPresenter, IDisposable
    {
        /// <summary>
        /// Marks "all object types"; GetObjectIndicationPropertyValues always puts it first and
        /// drops any duplicate of it from the stored values.
        /// </summary>
        private const string AllObjectTypesMark = "*";
        private BCRepository repository;
        private readonly BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private readonly List<BCDocumentType> includedDocumentTypes = new List<BCDocumentType>();
        /// <summary>
        /// Stays null when settings have no tagSet or its property name is empty;
        /// GetObjectIndicationPropertyValues treats null as an empty set.
        /// </summary>
        private readonly HashSet<string> objectIndicationPropertyValues;
        private readonly TagsSmartSearchResultPresenter searchResultPresenter;
        
        public TagsSmartSearchFormPresenter(BCRepository repository, EnvironmentSet settings)
        {
            if (repository == null) throw new ArgumentNullException("repository");
            if (settings == null) throw new ArgumentNullException("settings");

            this.repository = repository;

            navigationViewPropertyDefs = Utilities.GetNavigationViewPropertyDefs(settings, true, this.repository.Environment);
            includedDocumentTypes.Add(Utilities.GetTagDocumentType(settings, this.repository.Environment));
            
            // The callback reads the search properties when the result presenter invokes it, so
            // values set after construction are still seen.
            searchResultPresenter = new TagsSmartSearchResultPresenter(this.repository, settings, ProvideSearchParameters);

            // Retrieving list of object type property values
            if ((settings.tagSet != null) && !MeridianObjectId.IsNullOrEmpty(settings.tagSet.objectIndicationProperty))
            {
                BCPropertyDef propertyDef = Utilities.GetPropertyDefByName(settings.tagSet.objectIndicationProperty, this.repository.Environment);
                if (propertyDef != null)
                {
                    // The property definition is disposed as soon as its distinct values are
                    // copied into the set.
                    using (propertyDef)
                    {
                        objectIndicationPropertyValues =
                            new HashSet<string>(Utilities.GetDistinctPropertyValues(propertyDef));
                    }
                }
                // If no property definition was found, an empty set is used so the form still gets
                // the "*" entry.
                if (objectIndicationPropertyValues == null) objectIndicationPropertyValues = new HashSet<string>();
            }

        }

        ~TagsSmartSearchFormPresenter()
        {
            // Passing false keeps the finalizer from touching managed objects, which may already
            // have been finalized.
            Dispose(false);
        }

        protected bool Disposed { get; private set; }

        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // This guard makes repeated Dispose calls do nothing.
            if (!Disposed)
            {
                if (disposing)
                {
                    // The IsDisposed checks skip objects that were already disposed elsewhere.
                    if (navigationViewPropertyDefs != null && !navigationViewPropertyDefs.IsDisposed)
                    {
                        navigationViewPropertyDefs.Dispose();
                    }
                    foreach (BCDocumentType includedDocumentType in includedDocumentTypes)
                    {
                        if (includedDocumentType != null && !includedDocumentType.IsDisposed)
                        {
                            includedDocumentType.Dispose();
                        }
                    }
                    if (searchResultPresenter != null) ((IDisposable)searchResultPresenter).Dispose();
                    // Only the reference is dropped; the repository was passed in and is not
                    // disposed here.
                    repository = null;
                }
                Disposed = true;
            }
        }

        // ITagsSmartSearchFormPresenter Members

        IFragmentingDocumentSetPresenter ITagsSmartSearchFormPresenter.SearchResultPresenter
        {
            get { return searchResultPresenter; }
        }

        List<string> ITagsSmartSearchFormPresenter.GetObjectIndicationPropertyValues()
        {
            // The set is copied into a new list, so sorting and inserting leave it unchanged.
            // Example: {"Pump", "*", "valve"} becomes ["Pump", "valve"], is sorted ignoring case,
            // and returns ["*", "Pump", "valve"].
            var items = new List<string>(objectIndicationPropertyValues ?? new HashSet<string>());
            if (items.Contains(AllObjectTypesMark))
            {
                items.Remove(AllObjectTypesMark);
            }
            items.Sort(StringComparer.OrdinalIgnoreCase);
            items.Insert(0, AllObjectTypesMark);
            return items;
        }

        /// <summary>
        /// These three criteria are set by the form and read back by ProvideSearchParameters.
        /// </summary>
        string ITagsSmartSearchFormPresenter.tagId4Search { get; set; }
        
        string ITagsSmartSearchFormPresenter.description4Search { get; set; }

        string ITagsSmartSearchFormPresenter.tagType4Search { get; set; }

        // Private Methods

        private void ProvideSearchParameters(out string tagId, out string description, out string tagType)
        {
            // The casts are needed because the properties are explicit interface implementations.
            tagId = ((ITagsSmartSearchFormPresenter)this).tagId4Search;
            description = ((ITagsSmartSearchFormPresenter)this).description4Search;
            tagType = ((ITagsSmartSearchFormPresenter)this).tagType4Search;
        }
    }
}
