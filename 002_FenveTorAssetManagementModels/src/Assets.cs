/*
 * Finds the documents linked by reference to a chosen document in a repository and returns their
 * row data. Callers must set CurrentDocument first. Subclasses supply the reference direction, the
 * document types to include and a post-processing hook for the rows. GetReferencedDocumentsData
 * runs GetReferencedDocuments, flattens the result rows into objects and passes them to that hook.
 * Each query disposes the document types it was given.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using FenveTor.AssetManagement.Common;
using static FenveTor.AssetManagement.Common.Names.Propeties;
using FenveTor.AssetManagement.Settings.Environment;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.Models
{
  public abstract class Assets
  {
    #region ' Fields '
    protected readonly BCRepository repository;
    protected readonly EnvironmentSet settings;
    /// <summary>
    /// Stays null until the setter runs, and the getter refuses to return it while null.
    /// </summary>
    protected BCDocument currentDocument;
    #endregion

    #region ' Constructors '
    public Assets(BCRepository repository, EnvironmentSet settings)
    {
      if (repository == null)
      {
        throw new ArgumentNullException("repository");
      }

      this.repository = repository;

      if (settings == null)
      {
        throw new ArgumentNullException("settings");
      }

      this.settings = settings;
    }
    #endregion

    #region ' Properties '
    public BCDocument CurrentDocument
    {
      get
      {
        // Throws instead of returning null, so a query fails before any repository work when no
        // document has been chosen.
        if (currentDocument == null)
        {
          throw new AssetManagementException(AssetManagement_Models.CurrentDocumentIsInvalid);
        }

        return currentDocument;
      }
      set
      {
        if (value == null)
        {
          throw new ArgumentNullException(AssetManagement_Models.CurrentDocumentIsInvalid);
        }

        this.currentDocument = value;
      }
    }
	public abstract bool IsReferenceIncoming { get; }
	/// <summary>
	/// Read once per query, and every non-disposed item is disposed afterwards, so a cached list
	/// would hand out disposed types on the next call.
	/// </summary>
	protected abstract IList<BCDocumentType> GetIncludedDocumentTypes { get; }
    #endregion

    #region ' Public methods '
	public virtual IEnumerable<object> GetReferencedDocumentsData(BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions)
	{
		var referencedDocuments = GetReferencedDocuments(requestedPropertyDefinitions);
		// A null result, which means no included types, becomes an empty sequence, so the hook
		// never receives null.
		var docsArray = referencedDocuments == null
			? Enumerable.Empty<object>()
			: referencedDocuments.GetMultipleRowColumns(0, -1).OfType<object>();

		return ModifyReferencedDocumentsSet(docsArray, requestedPropertyDefinitions);
	}

	protected abstract IEnumerable<object> ModifyReferencedDocumentsSet(IEnumerable<object> docsArray, BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions);

    public virtual BCReadOnlyCollection<BCDocument> GetReferencedDocuments(BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions)
    {
      if (requestedPropertyDefinitions == null)
      {
        throw new ArgumentNullException("requestedPropertyDefinitions");
      }

		// The configured reference type is checked before the included types, so missing
		// configuration throws even when no query would run.
		if (this.settings.referenceSet == null || Settings.Common.MeridianObjectId.IsNullOrEmpty(this.settings.referenceSet.referenceType))
		{
			throw new AssetManagementException(AssetManagement_Models.Assets_ErrorMsg_ReferenceTypeDoesNotSelected);
		}

		var includedDocumentTypes = GetIncludedDocumentTypes;
		// Returns before the try block, so nothing is disposed on this path.
		if (includedDocumentTypes == null || includedDocumentTypes.Count <= 0)
		{
			return null;
		}

      try
      {
        using (BCEnvironment environment = this.repository.Environment)
        {
			using (var queryObject = this.repository.NewSearchQuery())
			{
				using (var filter = queryObject.NewPropertyFilter())
				{
					using (var propertySets = environment.PropertySets)
					{
						// The property set is disposed as soon as the name definition is read from
						// it.
						using (BCPropertySet commonPropertySet = propertySets["CommonPropertySet"])
						{
							filter.Property = commonPropertySet.GetPropertyDefWithName(Name.name);
						}
					}

					filter.Operator = OperatorKind.OpEqual;
					filter.Value = CurrentDocument.Name;

					// These settings choose which references are followed from the document whose
					// name exactly equals CurrentDocument.Name, and in which direction.
					queryObject.IncludeReferenced = RefInclusionKind.rikCurrent;
					queryObject.DocRefType = Utilities.GetTagReferenceType(this.settings, environment);
					queryObject.DocRefDirection = IsReferenceIncoming ? RefDirectionKind.rdkIncomingReference : RefDirectionKind.rdkOutgoingReference;

					// This second query carries only the document type filters, with null entries
					// skipped. Results come back sorted by name, ascending.
					using (var tmpQuery = this.repository.NewSearchQuery())
					{
						foreach (var docType in includedDocumentTypes)
						{
							if (docType != null)
							{
								tmpQuery.DocumentTypeFilters.Add(docType);
							}
						}

						return this.repository.ExecuteQuery(tmpQuery, requestedPropertyDefinitions, SortKind.sbByNameAsc, queryObject);
					}
				}
			}
		}
      }
      finally
      {
		// Also runs when the query throws.
		if (includedDocumentTypes != null)
		{
			foreach (var docType in includedDocumentTypes)
			{
				if (docType != null && !docType.IsDisposed)
				{
					docType.Dispose();
				}
			}
		}
      }
    }     
    #endregion
  }
}
