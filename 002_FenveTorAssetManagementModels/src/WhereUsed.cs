#region Using
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Environment;
using System;
using System.Collections.Generic;
#endregion
namespace FenveTor.AssetManagement.Models {

	/// <summary>
	/// Desploegue de ilustraciones de documentos a los que esta ligado el documento seleccionado.
	/// </summary>
	public sealed class WhereUsed: Assets {

		#region Constructors

		/// <summary>
		/// Creates a new instance of <see cref="WhereUsed"/>
		/// </summary>
		/// <param name="repository">Repository of data.</param>
		/// <param name="settings">Configurations used during the consultation.</param>
		public WhereUsed(BCRepository repository, EnvironmentSet settings)
		    : base(repository, settings) {
		}

		#endregion

		#region Properties

		/// <summary>
		/// Determina si se debe consultar el Código de Barras en relaciones entrantes (true) o salientes (false).
		/// </summary>
		public override bool IsReferenceIncoming => !settings.referenceSet?.refenceIsIncomingForDocument ?? false;

		/// <summary>
		/// Collection of document types to be consulted during the search.
		/// </summary>
		protected override IList<BCDocumentType> GetIncludedDocumentTypes {
			get {
				// Capacity is the full type count, an upper bound since types are only removed.
				List<BCDocumentType> includedDocuments = new List<BCDocumentType>(repository.Environment.DocumentTypes.Count);
				string tagDocumentType = Utilities.GetTagDocumentTypeName(settings);
				foreach (BCDocumentType documentType in repository.Environment.DocumentTypes) {
					// Hybrid part and emergency types are skipped by name prefix using the default
					// culture-sensitive StartsWith, while the tag type must match exactly under
					// ordinal comparison. If the tag name is null, Equals returns false and no
					// type is skipped for it.
					if ( documentType.Name.StartsWith("_HybridPartDocument") ||
						documentType.Name.StartsWith("_EmergencyDocument_") ||
						documentType.Name.Equals(tagDocumentType, StringComparison.Ordinal) ) {
						continue;
					} else {
						includedDocuments.Add(documentType);
					}
				}
				// A new list is built on every read of this property.
				return includedDocuments;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Modifies the document collection before setting it as the
		/// source of data of the result grid.
		/// </summary>
		protected override IEnumerable<object> ModifyReferencedDocumentsSet(IEnumerable<object> docsArray, BCCollectionBase<BCPropertyDef> requestedPropertyDefinitions) {
			// The collection is passed through unchanged.
			return docsArray;
		}

		#endregion
	}
}
