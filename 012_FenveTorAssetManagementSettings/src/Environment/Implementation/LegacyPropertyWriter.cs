/*
 * Writes an EnvironmentSet into the legacy general-settings XML and keeps three stored
 * property-definition collections in the Meridian environment in line with it. MergeSetToXml
 * copies each subset's values under a GeneralSettings/Properties node, creating that node if it is
 * absent. The OnDataWritten hook rebuilds the default tag view, default document view and AutoCAD
 * synchronizer search collections from property ids taken from the same set. Failures while
 * merging are logged and rethrown as SetWriterException. Failures inside a single collection
 * refresh are only logged.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Xml;
using log4net;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.AssetManagement.Settings.Common;
using LegacyNames = FenveTor.AssetManagement.Settings.Common.Names.Legacy;

namespace FenveTor.AssetManagement.Settings.Environment.Implementation
{
	internal class LegacyPropertyWriter : AbstractSetToMeridianEnvironmentWriter<EnvironmentSet>
    {
		#region Public

        /// <summary>
        /// Binds the writer to the legacy storage property set and the general-settings property
        /// within it, both given to the base class by name.
        /// </summary>
        public LegacyPropertyWriter(BCRepository repository)
			: base(repository, LegacyNames.StoragePropertySetName, LegacyNames.GeneralSettingsPropertyName)
        {}
		#endregion //Public

		#region Protected

		/// <summary>
		/// Subsets are merged in a fixed order into one shared properties node. A null subset
		/// throws inside the try, so it comes out as a SetWriterException, just like any XML error.
		/// </summary>
		protected override void MergeSetToXml(XmlDocument setDocument, EnvironmentSet set)
		{
			try
			{
				XmlNode setProperties = getPropertiesNode(setDocument);

				mergeTagSet(setProperties, setDocument, set.tagSet);
				mergeDocumentSet(setProperties, setDocument, set.documentSet);
				mergeReferenceSet(setProperties, setDocument, set.referenceSet);
				mergeOthereSet(setProperties, setDocument, set.otherSet);
				mergeTextSearchSet(setProperties, setDocument, set.textsearchSet);
			}
			catch (Exception exc)
			{
                logger.Error(AssetManagement_Settings.Environment_LPWriter_ErrMsg_MergingSetToXmlIsFailed, exc);
                // The original exception is kept as the inner exception of the SetWriterException.
                throw new SetWriterException(AssetManagement_Settings.Environment_LPWriter_ErrMsg_MergingSetToXmlIsFailed, exc);
			}
		}

		protected override void OnDataWritten(BCRepository repository, EnvironmentSet set, XmlDocument document)
		{
			// Each collection refresh logs and swallows its own failures, so a broken view
			// collection does not undo the XML that was written.
			refreshStoredPropertyDefCollectionsForViewTemplates(repository, set);
		}

		#endregion //Protected

		#region Private

		private static readonly ILog logger = LogManager.GetLogger(typeof(LegacyPropertyWriter));

		/// <summary>
		/// Returns the Properties element under the root GeneralSettings element, reusing what the
		/// document already holds and creating only the missing levels. An empty document gets both
		/// elements; a document with only GeneralSettings gets a new Properties child.
		/// </summary>
		private XmlNode getPropertiesNode(XmlDocument document)
		{
			XmlNode result = document.SelectSingleNode(string.Format("/{0}/{1}", LegacyNames.GeneralSettingsTagName, LegacyNames.PropertiesTagName));
			if (result == null)
			{
				XmlNode generalSettings = document.SelectSingleNode(string.Format("/{0}", LegacyNames.GeneralSettingsTagName));
				if (generalSettings == null)
					generalSettings = document.AppendChild(document.CreateNode(XmlNodeType.Element, LegacyNames.GeneralSettingsTagName, null));
				result = generalSettings.AppendChild(document.CreateNode(XmlNodeType.Element, LegacyNames.PropertiesTagName, null));
			}
			return result;
		}

		/// <summary>
		/// Writes each tag value as a named value under the properties node through the base
		/// SetValueNode. Most names come from the legacy name table, but the new-tags-folder flag
		/// uses the common Names table.
		/// </summary>
		private void mergeTagSet(XmlNode parentNode, XmlDocument document, TagSet set)
		{
			SetValueNode(document, parentNode, LegacyNames.TagDocType, set.documentType);
			SetValueNode(document, parentNode, LegacyNames.ObjectNumberProperty, set.idProperty);
			SetValueNode(document, parentNode, LegacyNames.ObjectDescriptionProperty, set.descriptionProperty);
            SetValueNode(document, parentNode, LegacyNames.ObjectApplicationProperty, set.applicationProperty);
            SetValueNode(document, parentNode, LegacyNames.PBSLevelProperty, set.objectIndicationProperty);
            SetValueNode(document, parentNode, LegacyNames.SearchAllPropsObj, set.globalSearchScope);
			SetValueNode(document, parentNode, Names.NewTagsFolderIsSelectable, set.newTagsFolderIsSelectable);
			SetValueNode(document, parentNode, LegacyNames.TagViewName, set.templateView);
		}

		private void mergeDocumentSet(XmlNode parentNode, XmlDocument document, DocumentSet set)
		{
			SetValueNode(document, parentNode, Names.RefPlaceholderDocType, set.refPlaceholderDocumentType);
			SetValueNode(document, parentNode, LegacyNames.DocumentAssetNumberProperty, set.idProperty);
			SetValueNode(document, parentNode, LegacyNames.DocumentDescription1Property, set.descriptionProperty);
			SetValueNode(document, parentNode, LegacyNames.DocumentDescription2Property, set.description2Property);
			SetValueNode(document, parentNode, LegacyNames.SearchAllPropsDoc, set.globalSearchScope);
			SetValueNode(document, parentNode, LegacyNames.DocViewName, set.templateView);
		}

		private void mergeReferenceSet(XmlNode parentNode, XmlDocument document, ReferenceSet set)
		{
			SetValueNode(document, parentNode, LegacyNames.DocRefType, set.referenceType);
			// The incoming-reference flag and the tag-to-tag visibility flag are stored with
			// different BoolEncoding values, so the two stored forms are not interchangeable.
			SetValueNode(document, parentNode, LegacyNames.ReferenceDirection, set.refenceIsIncomingForDocument, BoolEncoding.TwoOne);
			SetValueNode(document, parentNode, Names.Tag2TagReferencesAreVisible, set.tag2TagReferencesAreVisible, BoolEncoding.TrueFalse);
		}

		private void mergeOthereSet(XmlNode parentNode, XmlDocument document, OtherSet set)
		{
			SetValueNode(document, parentNode, LegacyNames.StatusMaintenanceProperty, set.statusMaintenanceProperty);
			SetValueNode(document, parentNode, Names.TagSyncReportDocumentType, set.tagSyncReportDocumentType);
		}

		private void mergeTextSearchSet(XmlNode parentNode, XmlDocument document, TextSearchSet set)
		{
			SetValueNode(document, parentNode, LegacyNames.RegularExpression, set.regularexpression);
		}

		/// <summary>
		/// The tag and document view collections pass true, so a property that cannot be resolved
		/// is skipped. The AutoCAD synchronizer collection passes false, so one bad id leaves that
		/// collection cleared rather than partly filled.
		/// </summary>
		private void refreshStoredPropertyDefCollectionsForViewTemplates(BCRepository repository, EnvironmentSet set)
		{
			refreshStoredPropertyDefCollection(
				repository,
				getPropertiesForTagTemplate(set),
				(MeridianStoredPropertyCollectionId)LegacyNames.NameOfStoredPropertyDefCollectionForDefaultTagView,
				true);

			refreshStoredPropertyDefCollection(
				repository,
				getPropertiesForDocumentTemplate(set),
				(MeridianStoredPropertyCollectionId)LegacyNames.NameOfStoredPropertyDefCollectionForDefaultDocumentView,
				true);

			// The helper's property ids are consumed inside the using block, before the helper is
			// disposed.
			using (PropertyCollectionForAutoCadSynchronizerSearch propertyIdSet = new PropertyCollectionForAutoCadSynchronizerSearch(repository.Environment, set))
				refreshStoredPropertyDefCollection(repository, propertyIdSet.PropertyIds, PropertyCollectionForAutoCadSynchronizerSearch.CollectionId, false);
		}

		/// <summary>
		/// The version-number property goes first, then the document id and both descriptions.
		/// Order matters because refreshStoredPropertyDefCollection compares names position by
		/// position.
		/// </summary>
		private IEnumerable<MeridianPropertyId> getPropertiesForDocumentTemplate(EnvironmentSet set)
		{
			List<MeridianPropertyId> result = new List<MeridianPropertyId>();
            tryAppendNotBlankAndUnique((MeridianPropertyId)"AMVersionablePropertySet._VERSIONNUMBER", result);
            tryAppendNotBlankAndUnique(set.documentSet.idProperty, result);
            tryAppendNotBlankAndUnique(set.documentSet.descriptionProperty, result);
            tryAppendNotBlankAndUnique(set.documentSet.description2Property, result);
			return result;
		}

		/// <summary>
		/// Tag view columns are the id, description, object indication and application properties,
		/// in that order, with blanks and repeats dropped.
		/// </summary>
		private IEnumerable<MeridianPropertyId> getPropertiesForTagTemplate(EnvironmentSet set)
		{
			List<MeridianPropertyId> result = new List<MeridianPropertyId>();
            tryAppendNotBlankAndUnique(set.tagSet.idProperty, result);
            tryAppendNotBlankAndUnique(set.tagSet.descriptionProperty, result);
            tryAppendNotBlankAndUnique(set.tagSet.objectIndicationProperty, result);
            tryAppendNotBlankAndUnique(set.tagSet.applicationProperty, result);
			return result;
		}

		/// <summary>
		/// Keeps the first occurrence: if descriptionProperty equals idProperty, the list holds
		/// that id once, at the id's position. Null or empty ids are skipped.
		/// </summary>
		private void tryAppendNotBlankAndUnique(MeridianPropertyId id, List<MeridianPropertyId> list)
		{
            if (!string.IsNullOrEmpty((string)id) && !list.Contains(id))
				list.Add(id);
		}

		/// <summary>
		/// Brings the named stored collection to exactly the given property list, creating the
		/// collection when the environment lacks one. It rewrites only when the count or any name
		/// at the same position differs, so an identical list leaves the collection untouched.
		/// Every exception, including the SetWriterException raised below, ends in the outer catch
		/// and is only logged, so callers see no failure from here.
		/// </summary>
		private void refreshStoredPropertyDefCollection(
			BCRepository repository, IEnumerable<MeridianPropertyId> properties, MeridianStoredPropertyCollectionId collectionId, bool ignoreNotAddedProperties)
		{
			try
			{
				// Each Meridian object obtained below is disposed by its own using block.
				using (BCEnvironment environment = repository.Environment)
				{
					using (BCCollection<BCStoredPropertyDefCollection> stgPCs = environment.StoredPropertyDefCollections)
					{
						using (
                            BCStoredPropertyDefCollection storedPropertyDefCollection =
                                stgPCs.IndexOf((string)collectionId) >= 0
                                    ? stgPCs[(string)collectionId]
									: environment.NewStoredPropertyDefCollection((string)collectionId))
						{
							using (BCCollection<BCPropertyDef> propertyDefs = storedPropertyDefCollection.PropertyDefs)
							{
                                // A null list is treated as empty, so an existing collection that
                                // has entries gets cleared.
                                if (properties == null)
                                {
                                    properties = new MeridianPropertyId[0];
                                }
								// Example: stored names [A.x, A.y] and ids [A.y, A.x] have equal
								// counts. The loop below then compares by position, finds A.x
								// differs from A.y, and forces a rewrite.
								bool propertyDefCollectionNeedsChanging =
									properties.Count() != propertyDefs.Count;
								if (!propertyDefCollectionNeedsChanging)
								{
									using (IEnumerator<BCPropertyDef> propDefEnumerator = propertyDefs.GetEnumerator())
									{
                                        IEnumerator<MeridianPropertyId> propIdEnumerator = properties.GetEnumerator();
										while (!propertyDefCollectionNeedsChanging && propIdEnumerator.MoveNext())
										{
											// The counts are equal at this point, so there is a
											// definition to pair with each id.
											propDefEnumerator.MoveNext();
											if (propDefEnumerator.Current.Name != (string)propIdEnumerator.Current)
												propertyDefCollectionNeedsChanging = true;
										}
									}
								}

								if (propertyDefCollectionNeedsChanging)
								{
									// The collection is emptied and rebuilt rather than patched,
									// so its final order follows the id list.
									ClearCollection(propertyDefs);

                                    IEnumerator<MeridianPropertyId> propertyIdsEnumerator =
										properties.GetEnumerator();
									while (propertyIdsEnumerator.MoveNext())
									{
										using (BCCollection<BCPropertySet> propSets = environment.PropertySets)
										{
											try
											{
                                                // The id is split at the first dot only.
                                                // 'AMVersionablePropertySet._VERSIONNUMBER' gives
                                                // set 'AMVersionablePropertySet' and property
                                                // '_VERSIONNUMBER', and 'S.a.b' gives set 'S' and
                                                // property 'a.b'. An id with no dot yields a single
                                                // part, so reading the second part throws and lands
                                                // in the catch below.
                                                string[] propIdParts = ((string)propertyIdsEnumerator.Current).Split(new Char[] { '.' }, 2);
												using (BCPropertySet propSet = propSets[propIdParts[0]])
												{
													using (BCPropertyDef propDef = propSet.GetPropertyDefWithName(propIdParts[1]))
														propertyDefs.Add(propDef);
												}
											}
											catch (Exception exc)
											{
												// When skipping is not allowed, the half-built
												// collection is cleared first. Any error from that
												// clear is ignored, so the original failure is the
												// one reported.
												if (!ignoreNotAddedProperties)
												{
													try
													{
														ClearCollection(propertyDefs);
													}
													catch { }
                                                    throw new SetWriterException(
															string.Format(
                                                                AssetManagement_Settings.Environment_LPWriter_ErrMsg_CannotAddPropertyToDefCollection,
                                                                (string)propertyIdsEnumerator.Current,
                                                                (string)collectionId
                                                                ),
                                                        exc);
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			catch (Exception exc)
			{
				logger.Error(
                    string.Format(AssetManagement_Settings.Environment_LPWriter_ErrMsg_CannotRefreshStoredPropertyDefCollection, (string)collectionId),
					exc);
			}
		}

		private void ClearCollection(BCCollection<BCPropertyDef> collection)
		{
			// Walks from the last index down so each removal does not shift the indexes still to
			// be visited. With three items it removes indexes 2, 1, then 0.
			for (int i = collection.Count - 1; i >= 0; i--)
			{
				using (BCPropertyDef item = collection[i]) 
					collection.Remove(item.Name);
			}
		}
		#endregion //Private
	}
}
