/*
 * Presents the references of a single document for the legacy tags view. The constructor resolves
 * which document holds the references and binds a Tags model to it. The view pulls rows through
 * GetReferencedDocuments, which pairs the navigation view's property definitions with the model's
 * referenced-document data and turns them into a DataTable. Capability flags, read from the
 * environment and application-link settings, tell the view which link, text-tag and
 * synchronization features to enable, and the remaining explicit interface members forward to the
 * base presenter.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.ApplicationLink;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.InnoCielo.Meridian.Client;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.UICommon;
using Utilities = FenveTor.AssetManagement.Models.Utilities;

namespace FenveTor.AssetManagement.UI.Tags
{
    public class LegacyTagsPresenter : PresenterBase, ILegacyTagsPresenter, ILegacyPresenter
    {
        private Models.Tags tags;
        public LegacyTagsPresenter(BCRepository repository, BCServiceProvider services, BCFSObject currentObject): base(repository, services)
        {
            if(currentObject == null) { throw new ArgumentNullException("currentObject"); }

            // A reference placeholder for the object takes precedence when one exists; otherwise
            // the object itself must be a BCDocument, and anything else is rejected with
            // AssetManagementException.
            BCDocument refHolder = Utilities.GetRefPlaceholder(currentObject);
            if (refHolder == null) { refHolder = currentObject as BCDocument; }
            if (refHolder == null) { throw new AssetManagementException(); }

            // The model's CurrentDocument must be set here because ReferencesHolder, the
            // synchronizer factory, the document-type check and ConvertToDataTable all read it.
            tags = new Models.Tags(base.Repository, this.environmentSettings);
            tags.CurrentDocument = refHolder;
        }

        protected override MeridianNavigationViewDisplayId StoredNavigationViewDisplayName
        {
            get { return this.environmentSettings.tagSet == null ? null : this.environmentSettings.tagSet.templateView; }
        }

        protected override MeridianNavigationViewDisplayId DefaultNavigationViewDisplayName { get { return (MeridianNavigationViewDisplayId)Settings.Common.Names.Legacy.TagViewName; } }

        protected override MeridianStoredPropertyCollectionId DefaultViewStoredPropertyCollectionName { get { return (MeridianStoredPropertyCollectionId)Settings.Common.Names.Legacy.NameOfStoredPropertyDefCollectionForDefaultTagView; } }

        #region ILegacyPresenter Members

        BCDocument ILegacyPresenter.ReferencesHolder { get { return this.tags.CurrentDocument; } }

        DataTable ILegacyPresenter.GetReferencedDocuments()
        {
            // The property definitions are disposed when the using block ends, so the DataTable is
            // fully built from them before that happens.
            using (BCCollectionBase<BCPropertyDef> propertyDefArray = base.GetNavigationViewPropertyDefs())
            {
                return ConvertToDataTable(propertyDefArray, this.tags.GetReferencedDocumentsData(propertyDefArray));
            }
        }

        public event EventHandler ReferencedDocumentsChanged;

        void ILegacyPresenter.OnReferencedDocumentsChanged()
        {
            // Copying the delegate first means a handler removed between the null check and the
            // call cannot cause a NullReferenceException.
            EventHandler handler = ReferencedDocumentsChanged;
            if (handler != null) { handler(this, new EventArgs()); }
        }
        #endregion

        #region ILegacyTagsPresenter Members

        bool ILegacyTagsPresenter.IsMaximoLinkAllowed
        {
            // True only when a linked system is configured and its name equals maximoName ignoring
            // case; a missing system or a null or empty name yields false.
            get { return this.amApplicationLinkSettings.System != null && !String.IsNullOrEmpty(this.amApplicationLinkSettings.System.Name) && this.amApplicationLinkSettings.System.Name.Equals(maximoName, StringComparison.OrdinalIgnoreCase); }
        }

        IAutoCadTagSynchronizerPresenter ILegacyTagsPresenter.CreateAutoCadTagSynchronizerPresenter(bool FromText, IWin32Window ownerWin)
        {
            return new AutoCadTagSynchronizerPresenter(this.tags.CurrentDocument, this.environmentSettings, base.Services, FromText, ownerWin);
        }

        bool ILegacyTagsPresenter.IsAutoCadTagSynchronizationSupported { get { return AutoCadTagSynchronizerPresenter.IsDocumentTypeSupported(this.tags.CurrentDocument); } }

        /// <summary>
        /// Text tags are offered whenever a non-empty search regular expression is configured; the
        /// expression itself is not validated here.
        /// </summary>
        bool ILegacyTagsPresenter.IsTextTagsSupported { get { return !String.IsNullOrEmpty(this.environmentSettings.textsearchSet.regularexpression); } }

        bool ILegacyTagsPresenter.AreTag2TagReferencesSupported { get { return false; } }
        
        #endregion

        #region private method(s)

        private DataTable ConvertToDataTable(BCCollectionBase<BCPropertyDef> propertyDefs, IEnumerable<object> tagDataArray)
        {
            // Either input being null yields null rather than an empty table, so callers of
            // GetReferencedDocuments must handle a null result.
            if (propertyDefs == null || tagDataArray == null) { return null; }

            return CreateDataTable(propertyDefs, null, tagDataArray, this.tags.CurrentDocument.ID);
        }
        #endregion

        #region ILegacyPresenter Members: Method(s)
        /// <summary>
        /// These explicit interface members only forward to the base implementations, making them
        /// reachable through ILegacyPresenter.
        /// </summary>
        void ILegacyPresenter.ShowDocumentPropertiesEditor(string documentId, bool readonlyMode, IWin32Window caller)
        {
            base.ShowDocumentPropertiesEditor(documentId, readonlyMode, caller);
        }

        void ILegacyPresenter.SendReportToExcel(DataTable dt, string headerText)
        {
            base.SendReportToExcel(dt, headerText);
        }

        #endregion
    }
}
