/*
 * Lists the documents that reference one current document as a DataTable for a legacy where-used
 * view. The constructor settles that document: a folder is swapped for the document whose ID a
 * main-tag script expression returns, and a Models.WhereUsed model is built from the repository
 * and the inherited environmentSettings. GetReferencedDocuments loads the navigation view's
 * property definitions, asks the model for the referencing documents, and turns them into a table
 * with an extra read-only path column. The other interface members raise
 * ReferencedDocumentsChanged or pass through to protected PresenterBase methods.
 */
using System;
using System.Data;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.Models;
using FenveTor.AssetManagement.Settings.Common;
using FenveTor.AssetManagement.UICommon;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Environment;

namespace FenveTor.AssetManagement.UI.WhereUsed
{
    public class LagacyWhereUsedPresenter : PresenterBase, ILegacyPresenter
    {
        #region Variables

        private readonly Models.WhereUsed documents;

        #endregion Variables

        #region Constructor

        public LagacyWhereUsedPresenter(IBCExtensionHost host, BCFSObject currentObject)
            : base(host.Repository, host.Services)
        {
            if (host == null)
                throw new ArgumentNullException("host");

            if (currentObject == null)
                throw new ArgumentNullException("currentObject");

            // A folder is replaced by the document named by the MainTagDocumentId script
            // expression. A result that is empty, or is not a string (so `as` gives null), throws
            // before any lookup.
            if (currentObject is BCFolder)
            {
                var tagId = host.ScriptObjects.EvaluateScriptExpression(Common.Names.Scripts.MainTagDocumentId) as string;
                if (string.IsNullOrEmpty(tagId))
                    throw new AssetManagementException(AssetManagement.Common.Resources.MainTagValidityChecker_FailedToRetrieveMainTag);

                currentObject = host.Repository.GetFSObject(tagId);
            }
            // environmentSettings is not declared here and comes from PresenterBase; the model
            // keeps it along with the repository.
            documents = new Models.WhereUsed(host.Repository, environmentSettings);
            // Any object that is not a BCDocument leaves CurrentDocument null, because the `as`
            // cast yields null.
            documents.CurrentDocument = currentObject as BCDocument;            
        }
        #endregion Constructor

        #region Properties

        /// <summary> Gets the stored navigation display name stored in the DocNavView.xml file.
        /// </summary>
        protected override MeridianNavigationViewDisplayId StoredNavigationViewDisplayName
        {
            get
            {
                // Returns null when no document set is configured; otherwise the set's
                // templateView is returned.
                if (environmentSettings.documentSet == null)
                    return null;

                return environmentSettings.documentSet.templateView;
            }
        }


        /// <summary> Gets the default navigation display name name kept in the DocNavView.xml file.
        /// </summary>
        protected override MeridianNavigationViewDisplayId DefaultNavigationViewDisplayName
        {
            get { return (MeridianNavigationViewDisplayId)Settings.Common.Names.Legacy.DocViewName; }
        }


        /// <summary> Gets the default stored property collection name kept in the DocProps.xml file.
        /// </summary>
        protected override MeridianStoredPropertyCollectionId DefaultViewStoredPropertyCollectionName
        {
            get { return (MeridianStoredPropertyCollectionId)Settings.Common.Names.Legacy.NameOfStoredPropertyDefCollectionForDefaultDocumentView; }
        }

        #endregion Properties

        #region ILegacyPresenter Members

        BCDocument ILegacyPresenter.ReferencesHolder
        {
            get { return documents.CurrentDocument; }
        }

        /// <summary>
        /// The property definitions are disposed only after the table is built, because
        /// ConvertToDataTable reads them through CreateDataTable.
        /// </summary>
        DataTable ILegacyPresenter.GetReferencedDocuments()
        {
            using (var propertyDefs = GetNavigationViewPropertyDefs())
            {
                return ConvertToDataTable(propertyDefs, documents.GetReferencedDocuments(propertyDefs));
            }
        }


        public event EventHandler ReferencedDocumentsChanged;
        void ILegacyPresenter.OnReferencedDocumentsChanged()
        {
            // Copying the delegate to a local first means a handler removed between the null check
            // and the call cannot cause a NullReferenceException.
            var handler = ReferencedDocumentsChanged;
            if (handler != null)
                handler(this, new EventArgs());
        }

        /// <summary>
        /// Returns null when either input is null or the collection reports no rows. Otherwise it
        /// takes the table from CreateDataTable, keyed by the current document's ID, and adds a
        /// string column holding each document's path.
        /// </summary>
        private DataTable ConvertToDataTable(BCCollectionBase<BCPropertyDef> propertyDefs, BCReadOnlyCollection<BCDocument> documentCollection)
        {
            if (propertyDefs == null || documentCollection == null || documentCollection.RowCount <= 0)
            {
                return null;
            }

            var table = CreateDataTable(propertyDefs, documentCollection, null, documents.CurrentDocument.ID);


            DataColumn column = new DataColumn();
            column.ColumnName = PresenterBase.ObjectPathColumnName;
            column.DataType = typeof(String);
            
            table.Columns.Add(column);

            // positioner is the row index, and it advances only through the assignment below. Row
            // N is filled with the path of the N-th document that reads without error.
            int positioner = 0;
            for (int docIndex = 0; docIndex < documentCollection.Count; docIndex++)
            {
                try
                {
                    // Each document is disposed as soon as its Path has been copied, and the empty
                    // catch keeps a failure on one document from stopping the loop.
                    using (var document = documentCollection[docIndex])
                    {
                        table.Rows[positioner++][column] = document.Path;
                    }
                }
                catch { }
            }
            // The column is set read-only only after the paths are written. Setting it earlier
            // would make those row assignments throw.
            table.Columns[column.ColumnName].ReadOnly = true;
            return table;
        }

        #endregion ILegacyPresenter Members

        #region overriding From IPresenter

        /// <summary>
        /// These explicit interface members expose the protected PresenterBase methods to callers
        /// that hold only ILegacyPresenter.
        /// </summary>
        void ILegacyPresenter.ShowDocumentPropertiesEditor(string documentId, bool readonlyMode, System.Windows.Forms.IWin32Window caller)
        {
            base.ShowDocumentPropertiesEditor(documentId, readonlyMode, caller);
        }

        void ILegacyPresenter.SendReportToExcel(DataTable dt, string headerText)
        {
            base.SendReportToExcel(dt, headerText);
        }

        #endregion overriding From IPresenter
    }
}
