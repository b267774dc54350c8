/*
 * Finds the tag documents linked to a document through a configured reference type and, in a
 * special mode, merges in tags inherited from the document's master copies. GetReferencedDocuments
 * runs GetDirectTagReferences on CurrentDocument. That query matches the source document by name,
 * follows direct references in the configured direction, and keeps only the types from
 * GetIncludedDocumentTypes. When the constructor sets WelvarelMode, ModifyReferencedDocumentsSet
 * filters the rows by project path, which GetFullProjectID builds from a master-copy chain. It
 * also adds rows found on each master copy, flags each row as direct or inherited, and drops rows
 * whose ID is a master of another kept tag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using FenveTor.AssetManagement.Common;
using static FenveTor.AssetManagement.Common.Names;
using FenveTor.InnoCielo.Meridian.Server;
using static FenveTor.AssetManagement.Common.Names.Propeties;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Class for tags joining to documents
    /// </summary>
    public sealed class Tags : Assets
    {
        /// <summary>
        /// Set only by the constructor; while false, ModifyReferencedDocumentsSet returns the query
        /// rows unchanged.
        /// </summary>
        private bool WelvarelMode = false;
        #region Constructors & Destructors
        /// <summary>
        /// Constructor for disconnected tags
        /// </summary>
        /// <param name="repository">An instance of <see cref="BCRepository">BCRepository</see> class</param>
        /// <param name="settings">An instance of <see cref="EnvironmentSet">EnvironmentSet</see> class</param>
        public Tags(BCRepository repository, EnvironmentSet settings) : base(repository, settings)
        {
            // getting ini settings
            IniSettingsHelper.GetIniSettings(repository);

            // if APWF is enabled and the references are of type "incoming"
            if (repository.APWFEnabled)
            {
                // The mode needs both APWF on the repository and incoming references, otherwise it
                // stays false; the null-conditional check treats a missing reference set as not
                // incoming.
                if (settings.referenceSet?.refenceIsIncomingForDocument == true)
                {
                    // set welvarel-mode
                    WelvarelMode = IniSettingsHelper.IsWelvarelApwf(repository);
                }
            }
        }
        #endregion
        #region Properties
        /// <summary>
        /// Is document-asset refenences is incoming
        /// </summary>
        public override bool IsReferenceIncoming
        {
            get
            {
                // A missing reference set counts as outgoing, and comparing with true gives false
                // unless the flag is set.
                if (settings.referenceSet == null) return false;
                return settings.referenceSet.refenceIsIncomingForDocument == true;
            }
        }
        /// <summary>
        /// Get document types included in the tag context
        /// </summary>
        protected override IList<BCDocumentType> GetIncludedDocumentTypes
        {
            get
            {
                // A new list is built on each call and holds at most the tag document type; the
                // capacity is only sized from the environment's type count. GetDirectTagReferences
                // disposes the returned types when it is done with them.
                List<BCDocumentType> includedDocTypes = new List<BCDocumentType>(repository.Environment.DocumentTypes.Count);
                BCDocumentType tagDocumentType = Utilities.GetTagDocumentType(settings, repository.Environment);
                if (tagDocumentType != null)
                    includedDocTypes.Add(tagDocumentType);
                return includedDocTypes;
            }
        }
        #endregion
        #region Overriden methods
        /// <summary>
        /// Gets all referenced documents of the document
        /// </summary>
        /// <param name="requestedPropertyDefinitions">A collection of property definitions
        /// that is needed to be returned along with the documents</param>        
        /// <returns>A collection of documents related to current one
        /// or <b>null</b> if there is no documets</returns>
        public override BCReadOnlyCollection<BCDocument> GetReferencedDocuments(BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions)
        {
            return GetDirectTagReferences(CurrentDocument, requestedPropertyDefinitions);
        }
        /// <summary>
        /// Queries the documents directly referenced to or from doc under the tag reference type,
        /// limited to the included document types. It is used for CurrentDocument and, in
        /// WelvarelMode, for each of its master copies. Returns null when no document type is
        /// included.
        /// </summary>
        BCReadOnlyCollection<BCDocument> GetDirectTagReferences(BCDocument doc, BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions)
        {
            if (requestedPropertyDefinitions == null)
                throw new ArgumentNullException("requestedPropertyDefinitions");

            // checking reference type of asset settings
            if (settings.referenceSet == null || MeridianObjectId.IsNullOrEmpty(settings.referenceSet.referenceType))
                throw new AssetManagementException(AssetManagement_Models.Assets_ErrorMsg_ReferenceTypeDoesNotSelected);

            // getting of included document types
            var includedDocTypes = GetIncludedDocumentTypes;
            // Returning here skips the finally block, which would have nothing to dispose for an
            // empty list.
            if (includedDocTypes == null || includedDocTypes.Count <= 0) return null;

            try
            {
                using (var env = repository.Environment)
                using (var query = repository.NewSearchQuery())
                using (var pf = query.NewPropertyFilter()) // creating a filter about current document
                {                    
                    // init query pf itself
                    using (var set = env.PropertySets)
                    using (var cps = set["CommonPropertySet"])
                        pf.Property = cps.GetPropertyDefWithName(Name.name);
                    // The outer query picks the starting document by exact name match, not by ID.
                    pf.Operator = OperatorKind.Equal;
                    pf.Value = doc.Name;

                    query.IncludeReferenced = RefInclusionKind.Direct;
                    query.DocRefType = Utilities.GetTagReferenceType(settings, env);
                    // The direction follows IsReferenceIncoming, so the same query serves both
                    // reference setups.
                    query.DocRefDirection = IsReferenceIncoming ? RefDirectionKind.Incoming : RefDirectionKind.Outgoing;

                    using (var subQuery = repository.NewSearchQuery())
                    {
                        foreach (var dt in includedDocTypes)
                        {
                            if (dt != null)
                                subQuery.DocumentTypeFilters.Add(dt);
                        }
                        // The subquery carries the document type filters and is run together with
                        // the outer query, with no index or sort condition.
                        return repository.ExecuteQuery(subQuery, requestedPropertyDefinitions, PropConstants.NoIndexNoSortCondition, query);
                    }
                }
            }
            finally
            {
                // Runs even when the query throws, releasing the document types taken from
                // GetIncludedDocumentTypes and skipping any already disposed.
                foreach (var dt in includedDocTypes)
                {
                    if (dt != null && !dt.IsDisposed)
                        dt.Dispose();
                }
            }
        }

        /// <summary>
        /// Modify a set of docs received from from the query
        /// </summary>
        protected override IEnumerable<object> ModifyReferencedDocumentsSet(IEnumerable<object> docsArray, BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions)
        {
            // Without WelvarelMode the rows pass through as they are, with no extra flag column.
            if (!WelvarelMode)
                return docsArray;

            // Each row is an object array whose first element is a document ID. Each kept row gets
            // one extra column: false for a tag found on the current document, true for one
            // inherited from a master copy. masterDocs collects every master of a kept tag so
            // those masters can be removed at the end.
            string projectID = GetFullProjectID(CurrentDocument);
            HashSet<string> masterDocs = new HashSet<string>();
            HashSet<string> tagDocs = new HashSet<string>();
            List<object> tagsToDocs = new List<object>();
            foreach (object[] objects in docsArray)
            {
                string docID = (string)objects[0];
                using (var doc = (BCDocument)repository.GetFSObject(docID))
                {
                    string tagProject = GetFullProjectID(doc);
                    // A direct tag is kept unless its project path has extra leading scopes beyond
                    // the document's path, which marks it as belonging to a more derived copy.
                    if (!IsTagInLowerContext(tagProject, projectID))
                    {
                        object[] extTags = new object[objects.Length + 1];
                        objects.CopyTo(extTags, 0);
                        extTags[objects.Length] = false;
                        tagsToDocs.Add(extTags);
                        tagDocs.Add(docID);
                        foreach (var master in GetAllMastersOfTheDoc(docID))
                            masterDocs.Add(master);
                    }
                }
            }

            var iterativeDoc = CurrentDocument;
            // Walks up the current document's master-copy chain. iterativeDoc advances before the
            // query, so a null result just moves on to the next master.
            while (!string.IsNullOrEmpty(iterativeDoc.MasterCopyID))
            {
                iterativeDoc = iterativeDoc.MasterCopy;
                using (var tags = GetDirectTagReferences(iterativeDoc, requestedPropertyDefinitions))
                {
                    if (tags == null)
                        continue;
                    foreach (object[] objects in tags.GetMultipleRowColumns(0, -1).OfType<object>())
                    {
                        string tagID = (string)objects[0];
                        // Skips tags already kept and tags that are masters of a kept tag, so a
                        // derived copy wins over its original.
                        if (tagDocs.Contains(tagID) || masterDocs.Contains(tagID))
                            continue;

                        using (var doc = (BCDocument)repository.GetFSObject(tagID))
                        {
                            string tagProject = GetFullProjectID(doc);
                            // An inherited tag must lie in the document's own scope chain or above
                            // it. For example, the document path C\B\A\ accepts a tag with path
                            // B\A\ or C\B\A\, but not D\C\B\A\.
                            if (IsTagInSameOrUpperContext(tagProject, projectID))
                            {
                                object[] extTags = new object[objects.Length + 1];
                                objects.CopyTo(extTags, 0);
                                extTags[objects.Length] = true;
                                tagsToDocs.Add(extTags);
                                tagDocs.Add(tagID);
                                foreach (var master in GetAllMastersOfTheDoc(tagID))
                                    masterDocs.Add(master);
                            }
                        }
                    }
                }
            }

            // A tag added early may turn out to be a master of a tag added later, so masters are
            // removed in this final pass rather than while adding.
            List<object> updatedTagsToDocs = new List<object>();
            foreach (object[] objects in tagsToDocs)
            {
                string docID = (string)objects[0];
                if (!masterDocs.Contains(docID))
                    updatedTagsToDocs.Add(objects);
            }
            return updatedTagsToDocs;
        }

        /// <summary>
        /// Returns the master-copy IDs up the chain of docID, excluding docID itself; the list is
        /// empty when the document has no master.
        /// </summary>
        private IEnumerable<string> GetAllMastersOfTheDoc(string docID)
        {
            List<string> masters = new List<string>();
            for (var doc = (BCDocument)repository.GetFSObject(docID);
                !string.IsNullOrEmpty(doc.MasterCopyID);
                doc = doc.MasterCopy)
            {
                masters.Add(doc.MasterCopyID);
            }
            return masters;
        }

        /// <summary>
        /// Plain string suffix test: true when the tag path ends with the document path and is
        /// longer, e.g. tag D\C\ against document C\. A null path gives false.
        /// </summary>
        private bool IsTagInLowerContext(string tagProjectPath, string docProjectPath)
        {
            if (tagProjectPath == null || docProjectPath == null)
                return false;
            if (tagProjectPath.EndsWith(docProjectPath, StringComparison.InvariantCultureIgnoreCase) && tagProjectPath.Length > docProjectPath.Length)
                return true;
            return false;
        }

        /// <summary>
        /// True when the document path ends with the tag path, equal paths included, e.g. document
        /// C\B\ against tag B\ or C\B\. A null path gives false.
        /// </summary>
        private bool IsTagInSameOrUpperContext(string tagProjectPath, string docProjectPath)
        {
            if (tagProjectPath == null || docProjectPath == null)
                return false;
            if (docProjectPath.EndsWith(tagProjectPath, StringComparison.InvariantCultureIgnoreCase) && docProjectPath.Length >= tagProjectPath.Length)
                return true;
            return false;
        }

        /// <summary>
        /// Builds a path from the document's own scope followed by each master copy's scope, with
        /// backslashes between them and at the end. For example, scope C with master B and its
        /// master A gives C\B\A\. Empty master scopes are skipped, but the document's own scope is
        /// used as it is.
        /// </summary>
        private string GetFullProjectID(BCDocument doc)
        {
            string result = doc.ProjectScopeID;
            while (!string.IsNullOrEmpty(doc.MasterCopyID))
            {
                doc = doc.MasterCopy;
                string projectID = doc.ProjectScopeID;
                if (!string.IsNullOrEmpty(projectID))
                    result += $@"\{projectID}";
            }
            result += @"\";
            return result;
        }
        #endregion
    }
}
