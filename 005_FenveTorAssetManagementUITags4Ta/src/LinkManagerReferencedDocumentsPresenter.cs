using System;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Server;
namespace FenveTor.AssetManagement.UI.Tags4Tag
{
    /// <summary>
    /// Lists the documents that the current document references, using state supplied through
    /// Reinitialize rather than loaded by the base class.
    /// </summary>
    internal class LinkManagerReferencedDocumentsPresenter : AbstractReferencedDocumentListPresenter
    {
        /// <summary>
        /// The constructor checks fewer arguments than Reinitialize; Reinitialize runs here too, so
        /// its checks on tag type, property defs and included types also apply at construction.
        /// </summary>
        public LinkManagerReferencedDocumentsPresenter(
            EnvironmentSet environmentSettings,
            BCRepository repository,
            BCDocument currentDocument,
            BCDocumentType tagDocumentType,
            BCDocRefType docRefType,
            BCCollection<BCPropertyDef> navigationViewPropertyDefs,
            System.Collections.Generic.IEnumerable<BCDocumentType> includedDocumentTypes,
            bool bidirectional)
            : base(environmentSettings, bidirectional)
        {
            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }
            if (environmentSettings == null)
            {
                throw new System.ArgumentNullException("environmentSettings");
            }
            if (currentDocument == null)
            {
                throw new System.ArgumentNullException("currentDocument");
            }
            // Reinitialize must run before the column move because it builds the data table holder
            // over this.dataTable.
            this.Reinitialize(repository, currentDocument, tagDocumentType, docRefType, navigationViewPropertyDefs, includedDocumentTypes);
            // Removing and adding the same column again moves it to the last position of the
            // table; the column itself is unchanged.
            this.dataTable.Columns.Remove(this.ReferenceDirectionColumn);
            this.dataTable.Columns.Add(this.ReferenceDirectionColumn);
        }

        /// <summary>
        /// Drops references to the repository and current document but does not dispose them,
        /// because they come from the caller.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!this.Disposed)
            {
                if (disposing)
                {
                    ((IDisposable)this.dataTableHolder).Dispose();

                    // Clearing the fields lets the caller's repository and document objects be
                    // collected while this presenter is still reachable.
                    this.currentDocument = null;
                    this.navigationViewPropertyDefs = null;
                    this.repository = null;
                }
            }

            base.Dispose(disposing);
        }

        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LinkManagerReferencedDocumentsPresenter));
        private BCRepository repository;
        private BCDocument currentDocument;
        private BCDocumentType tagDocumentType;
        private BCDocRefType docRefType;
        private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private System.Collections.Generic.IEnumerable<BCDocumentType> includedDocumentTypes;
        private PresenterDataTableHolder dataTableHolder;

        protected override BCRepository Repository
        {
            get { return this.repository; }
        }

        protected override BCDocument CurrentDocument
        {
            get { return this.currentDocument; }
        }

        protected override BCDocumentType TagDocumentType
        {
            get { return this.tagDocumentType; }
        }

        protected override BCDocRefType DocRefType
        {
            get { return this.docRefType; }
        }

        protected override BCCollection<BCPropertyDef> NavigationViewPropertyDefs
        {
            get { return this.navigationViewPropertyDefs; }
        }

        protected override System.Collections.Generic.IEnumerable<BCDocumentType> IncludedDocumentTypes
        {
            get { return this.includedDocumentTypes; }
        }

        protected override PresenterDataTableHolder DataTableHolder
        {
            get { return this.dataTableHolder; }
        }

        /// <summary>
        /// Can be called again to point the presenter at another document; the old data table
        /// holder is disposed and replaced, so only one holder ever wraps the table.
        /// </summary>
        public void Reinitialize(
            BCRepository repository,
            BCDocument currentDocument,
            BCDocumentType tagDocumentType,
            BCDocRefType docRefType,
            BCCollection<BCPropertyDef> navigationViewPropertyDefs,
            System.Collections.Generic.IEnumerable<BCDocumentType> includedDocumentTypes)
        {
            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }
            if (currentDocument == null)
            {
                throw new System.ArgumentNullException("currentDocument");
            }
            if (tagDocumentType == null)
            {
                throw new System.ArgumentNullException("tagDocumentType");
            }
            if (navigationViewPropertyDefs == null)
            {
                throw new System.ArgumentNullException("navigationViewPropertyDefs");
            }
            if (includedDocumentTypes == null)
            {
                throw new System.ArgumentNullException("includedDocumentTypes");
            }

            this.repository = repository;
            this.currentDocument = currentDocument;
            this.tagDocumentType = tagDocumentType;
            // docRefType is stored unchecked and may be null.
            this.docRefType = docRefType;
            this.navigationViewPropertyDefs = navigationViewPropertyDefs;
            this.includedDocumentTypes = includedDocumentTypes;

            // On the first call from the constructor the holder is still null, so there is nothing
            // to dispose.
            if (!object.Equals(this.dataTableHolder, null))
            {
                ((IDisposable)this.dataTableHolder).Dispose();
            }

            this.dataTableHolder = new PresenterDataTableHolder(this.dataTable, this.navigationViewPropertyDefs);
            // DisplayName is shown even if the property defs would otherwise hide it.
            this.dataTableHolder.UnhideColumns(new System.Collections.Generic.List<string>
            {
                AssetManagement.Common.Names.Propeties.DisplayName.name
            });
        }
    }
}
