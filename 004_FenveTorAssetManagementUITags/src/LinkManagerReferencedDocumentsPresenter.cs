/*
 * Supplies the referenced-documents list for the link manager by handing the abstract list
 * presenter its repository, current document, tag document type, reference type, view property
 * definitions and allowed document types through overridden properties. Reinitialize sets all of
 * these and rebuilds the PresenterDataTableHolder over the shared dataTable, so the same presenter
 * can be pointed at another document without being recreated. Dispose releases the holder and
 * drops the references.
 */
using System;
using System.Collections.Generic;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.UICommon;

namespace FenveTor.AssetManagement.UI.Tags
{
    internal class LinkManagerReferencedDocumentsPresenter : AbstractReferencedDocumentListPresenter
    {
        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(LinkManagerReferencedDocumentsPresenter));

        private BCRepository repository;
        private BCDocument currentDocument;
        private BCDocumentType tagDocumentType;
        private BCDocRefType docRefType;
        private BCCollection<BCPropertyDef> navigationViewPropertyDefs;
        private IEnumerable<BCDocumentType> includedDocumentTypes;
        private PresenterDataTableHolder dataTableHolder;

        public LinkManagerReferencedDocumentsPresenter(EnvironmentSet environmentSettings, BCRepository repository, BCDocument currentDocument
            , BCDocumentType tagDocumentType, BCDocRefType docRefType, BCCollection<BCPropertyDef> navigationViewPropertyDefs
            , IEnumerable<BCDocumentType> includedDocumentTypes, bool bidirectional)
            : base(environmentSettings, bidirectional)
        {
            if (repository == null) { throw new ArgumentNullException("repository"); }
            if (environmentSettings == null) { throw new ArgumentNullException("environmentSettings"); }
            if (currentDocument == null) { throw new ArgumentNullException("currentDocument"); }
            // Reinitialize repeats the repository and document checks and also rejects a null tag
            // document type, property definitions or included types; docRefType is the only
            // argument it accepts as null.
            Reinitialize(repository, currentDocument, tagDocumentType, docRefType, navigationViewPropertyDefs, includedDocumentTypes);

            // Removing and re-adding the reference direction column moves it to the end of the
            // table's column collection.
            this.dataTable.Columns.Remove(ReferenceDirectionColumn);
            this.dataTable.Columns.Add(ReferenceDirectionColumn);
        }

        protected override void Dispose(bool disposing)
        {
            // The Disposed guard makes a second Dispose call skip the cleanup, while the base
            // Dispose still runs every time.
            if (!this.Disposed)
            {
                if (disposing)
                {
                    ((IDisposable)this.dataTableHolder).Dispose();
                    // Only the references are cleared here; the document and property definitions
                    // are not disposed by this presenter.
                    this.currentDocument = null;
                    this.navigationViewPropertyDefs = null;
                    this.repository = null;
                }
            }

            base.Dispose(disposing);
        }

        #region Implementation of AbstractReferencedDocumentListPresenter

        /// <summary>
        /// The abstract base reads its inputs through these overrides, so whatever the latest
        /// Reinitialize stored is what it sees.
        /// </summary>
        protected override BCRepository Repository { get { return this.repository; } }

        protected override BCDocument CurrentDocument { get { return this.currentDocument; } }

        protected override BCDocumentType TagDocumentType { get { return this.tagDocumentType; } }

        protected override BCDocRefType DocRefType { get { return this.docRefType; } }

        protected override BCCollection<BCPropertyDef> NavigationViewPropertyDefs { get { return this.navigationViewPropertyDefs; } }

        protected override IEnumerable<BCDocumentType> IncludedDocumentTypes { get { return this.includedDocumentTypes; } }

        protected override PresenterDataTableHolder DataTableHolder { get { return this.dataTableHolder; } }

        #endregion

        #region Public methods

        public void Reinitialize(BCRepository repository, BCDocument currentDocument, BCDocumentType tagDocumentType, BCDocRefType docRefType, BCCollection<BCPropertyDef> navigationViewPropertyDefs, IEnumerable<BCDocumentType> includedDocumentTypes)
        {
            if (repository == null) { throw new ArgumentNullException("repository"); }
            if (currentDocument == null) { throw new ArgumentNullException("currentDocument"); }
            if (tagDocumentType == null) { throw new ArgumentNullException("tagDocumentType"); }
            if (navigationViewPropertyDefs == null) { throw new ArgumentNullException("navigationViewPropertyDefs"); }
            if (includedDocumentTypes == null) { throw new ArgumentNullException("includedDocumentTypes"); }

            this.repository = repository;
            this.currentDocument = currentDocument;
            this.tagDocumentType = tagDocumentType;
            this.docRefType = docRefType;
            this.navigationViewPropertyDefs = navigationViewPropertyDefs;
            this.includedDocumentTypes = includedDocumentTypes;

            // Any holder left from an earlier call is disposed before a new one is created over
            // the same dataTable, so each call leaves only one live holder.
            if (this.dataTableHolder != null) { ((IDisposable)this.dataTableHolder).Dispose(); }
            this.dataTableHolder = new PresenterDataTableHolder(this.dataTable, navigationViewPropertyDefs);
            // The display-name column is unhidden for every holder, regardless of which property
            // definitions were given.
            this.dataTableHolder.UnhideColumns(new[] { Names.Propeties.DisplayName.name });
        }

        #endregion
    }
}
