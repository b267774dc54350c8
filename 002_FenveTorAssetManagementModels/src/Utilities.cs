namespace FenveTor.AssetManagement.Models
{
    /// <summary>
    /// Holds no fields, so calls share no state beyond the repository objects passed in by the
    /// caller.
    /// </summary>
    public static class Utilities
    {
        /// <summary>
        /// Each call creates a new LegacyPropertyLoader and disposes it around a single Load call,
        /// so the settings are read again every time; pass the result to the EnvironmentSet
        /// overloads to avoid repeated loads.
        /// </summary>
        public static FenveTor.AssetManagement.Settings.Environment.EnvironmentSet GetEnvironmentSettings(FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            using (FenveTor.AssetManagement.Settings.Common.ISetLoader<FenveTor.AssetManagement.Settings.Environment.EnvironmentSet> setLoader = new FenveTor.AssetManagement.Settings.Environment.Implementation.LegacyPropertyLoader(environment.Repository))
            {
                return setLoader.Load(true);
            }
        }

        /// <summary>
        /// A null settings argument is allowed here and simply yields null.
        /// </summary>
        public static string GetTagDocumentTypeName(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet settings)
        {
            // Null is returned when the settings, their tagSet or its documentType is missing, or
            // when documentType renders as an empty string; otherwise the name is whatever text
            // documentType gives through ToString.
            return settings == null || settings.tagSet == null || settings.tagSet.documentType == null || string.IsNullOrEmpty(settings.tagSet.documentType.ToString()) ? null : settings.tagSet.documentType.ToString();
        }

        /// <summary>
        /// Loads the settings from the environment's repository on every call and delegates to the
        /// EnvironmentSet overload, so the same null and empty-text rules apply to the loaded set.
        /// </summary>
        public static string GetTagDocumentTypeName(FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            using (FenveTor.AssetManagement.Settings.Common.ISetLoader<FenveTor.AssetManagement.Settings.Environment.EnvironmentSet> setLoader = new FenveTor.AssetManagement.Settings.Environment.Implementation.LegacyPropertyLoader(environment.Repository))
            {
                return FenveTor.AssetManagement.Models.Utilities.GetTagDocumentTypeName(setLoader.Load(true));
            }
        }

        /// <summary>
        /// settings may be null here, but environment may not. The configured tag type name is
        /// matched against the environment's document types ordinally and ignoring case, so a
        /// setting of "tag" matches a type named "Tag". The first match in enumeration order wins.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocumentType GetTagDocumentType(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet settings, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            // When no tag type is configured the name is null. string.Compare treats null as less
            // than any string, so no type with a non-null name matches, and null is returned.
            string name = FenveTor.AssetManagement.Models.Utilities.GetTagDocumentTypeName(settings);
            FenveTor.InnoCielo.Meridian.Server.BCDocumentType bcDocumentType = null;

            foreach (FenveTor.InnoCielo.Meridian.Server.BCDocumentType item in environment.DocumentTypes)
            {
                // A zero result means equal under ordinal case-insensitive rules; culture-specific
                // case folding is not applied.
                if (string.Compare(item.Name, name, System.StringComparison.OrdinalIgnoreCase) == 0)
                {
                    bcDocumentType = item;
                    break;
                }
            }

            return bcDocumentType;
        }

        /// <summary>
        /// Same search as the overload above, but the name comes from settings loaded from the
        /// environment's repository on every call.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocumentType GetTagDocumentType(FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            string name = FenveTor.AssetManagement.Models.Utilities.GetTagDocumentTypeName(environment);
            FenveTor.InnoCielo.Meridian.Server.BCDocumentType bcDocumentType = null;

            foreach (FenveTor.InnoCielo.Meridian.Server.BCDocumentType item in environment.DocumentTypes)
            {
                if (string.Compare(item.Name, name, System.StringComparison.OrdinalIgnoreCase) == 0)
                {
                    bcDocumentType = item;
                    break;
                }
            }

            return bcDocumentType;
        }

        /// <summary>
        /// Ref placeholder counterpart of the tag name lookup. It reads
        /// documentSet.refPlaceholderDocumentType instead of tagSet.documentType, with the same
        /// handling of null parts and empty text.
        /// </summary>
        public static string GetRefPlaceholderDocumentTypeName(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet settings)
        {
            return settings == null || settings.documentSet == null || settings.documentSet.refPlaceholderDocumentType == null || string.IsNullOrEmpty(settings.documentSet.refPlaceholderDocumentType.ToString()) ? null : settings.documentSet.refPlaceholderDocumentType.ToString();
        }

        /// <summary>
        /// Loads the settings on every call and delegates, so a missing or empty setting yields
        /// null rather than an exception.
        /// </summary>
        public static string GetRefPlaceholderDocumentTypeName(FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            using (FenveTor.AssetManagement.Settings.Common.ISetLoader<FenveTor.AssetManagement.Settings.Environment.EnvironmentSet> setLoader = new FenveTor.AssetManagement.Settings.Environment.Implementation.LegacyPropertyLoader(environment.Repository))
            {
                return FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentTypeName(setLoader.Load(true));
            }
        }

        /// <summary>
        /// Resolves the ref placeholder type name with the same ordinal, case-insensitive
        /// first-match search used for tags. The result is null when the setting is unset or no
        /// document type carries that name.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocumentType GetRefPlaceholderDocumentType(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet settings, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            string name = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentTypeName(settings);
            FenveTor.InnoCielo.Meridian.Server.BCDocumentType bcDocumentType = null;

            foreach (FenveTor.InnoCielo.Meridian.Server.BCDocumentType item in environment.DocumentTypes)
            {
                if (string.Compare(item.Name, name, System.StringComparison.OrdinalIgnoreCase) == 0)
                {
                    bcDocumentType = item;
                    break;
                }
            }

            return bcDocumentType;
        }

        /// <summary>
        /// Settings are loaded from the repository on each call before searching. GetRefPlaceholder
        /// and GetRefPlaceholderIdByScript use this overload, so every call to them reads the
        /// settings again.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocumentType GetRefPlaceholderDocumentType(FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            string name = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentTypeName(environment);
            FenveTor.InnoCielo.Meridian.Server.BCDocumentType bcDocumentType = null;

            foreach (FenveTor.InnoCielo.Meridian.Server.BCDocumentType item in environment.DocumentTypes)
            {
                if (string.Compare(item.Name, name, System.StringComparison.OrdinalIgnoreCase) == 0)
                {
                    bcDocumentType = item;
                    break;
                }
            }

            return bcDocumentType;
        }

        /// <summary>
        /// Unlike the document type lookups, both arguments are required here. The result is null
        /// when no reference set or reference type id is configured, or when the environment has no
        /// reference type under that id.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocRefType GetTagReferenceType(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet settings, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (settings == null)
            {
                throw new System.ArgumentNullException("settings");
            }

            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            FenveTor.InnoCielo.Meridian.Server.BCDocRefType bcDocRefType = null;

            // MeridianObjectId.IsNullOrEmpty covers both a missing id and an empty one, so either
            // skips the lookup and leaves the result null.
            if (settings.referenceSet != null && !FenveTor.AssetManagement.Settings.Common.MeridianObjectId.IsNullOrEmpty(settings.referenceSet.referenceType))
            {
                // The collection is disposed when the block ends; only the element taken from it
                // is handed back to the caller.
                using (FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCDocRefType> docRefTypes = environment.DocRefTypes)
                {
                    // The reference type id is converted to its string form for the lookup, and
                    // IndexOf gives a negative value when no such reference type exists.
                    int num = docRefTypes.IndexOf((string)settings.referenceSet.referenceType);

                    if (num >= 0)
                    {
                        bcDocRefType = docRefTypes[num];
                    }
                }
            }

            return bcDocRefType;
        }

        /// <summary>
        /// Returns the property filters of a stored navigation view. The result is null when no
        /// view name is stored or when the stored name equals the default view name. A stored name
        /// that is not among the environment's navigation views throws AssetManagementException
        /// carrying that name.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCPropertyFilter> GetNavigationViewPropertyFilters(FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId storedNavigationViewDisplayName, FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId defaultNavigationViewDisplayName, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            try
            {
                if (!FenveTor.AssetManagement.Settings.Common.MeridianObjectId.IsNullOrEmpty(storedNavigationViewDisplayName))
                {
                    FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId displayName = storedNavigationViewDisplayName;
                    // A stored name equal to the default name is treated the same as no stored
                    // name, so the view lookup is skipped and the method falls through to return
                    // null.
                    if (!displayName.Equals(defaultNavigationViewDisplayName))
                    {
                        using (FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCNavigationView> collection = environment.NavigationViews)
                        {
                            // Views are looked up by display name in string form, and a negative
                            // index means the configured view is not present in the repository.
                            int num = collection.IndexOf((string)displayName);

                            if (num < 0)
                            {
                                throw new FenveTor.AssetManagement.Common.AssetManagementException(string.Format(FenveTor.AssetManagement.Models.AssetManagement_Models.Assets_ErrorMsg_NavigationViewIsNotFound, displayName));
                            }

                            // The view is disposed when the block ends; its PropertyFilters
                            // collection is what the caller receives.
                            using (FenveTor.InnoCielo.Meridian.Server.BCNavigationView bcNavigationView = collection[num])
                            {
                                return bcNavigationView.PropertyFilters;
                            }
                        }
                    }
                }

                return null;
            }
            finally
            {
                environment = null;
            }
        }

        /// <summary>
        /// Returns the column property definitions for a navigation view. A stored name that is set
        /// and differs from the default selects that view's ColumnPropertyDefCollection, and throws
        /// AssetManagementException if the view is not found. Otherwise the definitions come from
        /// the stored collection named by defaultViewStoredPropertyCollectionName, which must exist
        /// or AssetManagementException is thrown.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCPropertyDef> GetNavigationViewPropertyDefs(FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId storedNavigationViewDisplayName, FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId defaultNavigationViewDisplayName, FenveTor.AssetManagement.Settings.Common.MeridianStoredPropertyCollectionId defaultViewStoredPropertyCollectionName, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            try
            {
                if (!FenveTor.AssetManagement.Settings.Common.MeridianObjectId.IsNullOrEmpty(storedNavigationViewDisplayName))
                {
                    FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId displayName = storedNavigationViewDisplayName;
                    // Same rule as in the filter lookup: a stored name equal to the default skips
                    // the view lookup, but here control falls through to the default stored
                    // collection instead of returning null.
                    if (!displayName.Equals(defaultNavigationViewDisplayName))
                    {
                        using (FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCNavigationView> collection = environment.NavigationViews)
                        {
                            int num = collection.IndexOf((string)displayName);

                            if (num < 0)
                            {
                                throw new FenveTor.AssetManagement.Common.AssetManagementException(string.Format(FenveTor.AssetManagement.Models.AssetManagement_Models.Assets_ErrorMsg_NavigationViewIsNotFound, displayName));
                            }

                            using (FenveTor.InnoCielo.Meridian.Server.BCNavigationView bcNavigationView = collection[num])
                            {
                                // The column definition collection and the view are both disposed
                                // on leaving their blocks; only the PropertyDefs collection read
                                // from them is returned.
                                using (FenveTor.InnoCielo.Meridian.Server.BCStoredPropertyDefCollection propertyDefCollection = bcNavigationView.ColumnPropertyDefCollection)
                                {
                                    return propertyDefCollection.PropertyDefs;
                                }
                            }
                        }
                    }
                }

                // Reached when no stored view name is set or it equals the default, so every such
                // call depends on the default view's stored collection being present.
                using (FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCStoredPropertyDefCollection> collection = environment.StoredPropertyDefCollections)
                {
                    // The collection id is converted to its string form and looked up by name; a
                    // negative index leads to the exception below, which carries no name.
                    int num = collection.IndexOf((string)defaultViewStoredPropertyCollectionName);

                    if (num < 0)
                    {
                        throw new FenveTor.AssetManagement.Common.AssetManagementException(FenveTor.AssetManagement.Models.AssetManagement_Models.Assets_ErrorMsg_StoredPropertyCollectionForDefaultNavigationViewIsNotFound);
                    }

                    using (FenveTor.InnoCielo.Meridian.Server.BCStoredPropertyDefCollection storedPropertyDefCollection = collection[num])
                    {
                        return storedPropertyDefCollection.PropertyDefs;
                    }
                }
            }
            finally
            {
                environment = null;
            }
        }

        /// <summary>
        /// Chooses the document or tag branch. With tagNavigationView false, the documentSet
        /// template view is compared with the legacy document view name; otherwise the tagSet
        /// template view is compared with the legacy tag view name. environmentSettings itself must
        /// not be null, because its members are read directly. A missing documentSet or tagSet
        /// passes a null stored name, which yields null.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCPropertyFilter> GetNavigationViewPropertyFilters(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet environmentSettings, bool tagNavigationView, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            return !tagNavigationView ? FenveTor.AssetManagement.Models.Utilities.GetNavigationViewPropertyFilters(environmentSettings.documentSet == null ? null : environmentSettings.documentSet.templateView, (FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId)FenveTor.AssetManagement.Settings.Common.Names.Legacy.DocViewName, environment) : FenveTor.AssetManagement.Models.Utilities.GetNavigationViewPropertyFilters(environmentSettings.tagSet == null ? null : environmentSettings.tagSet.templateView, (FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId)FenveTor.AssetManagement.Settings.Common.Names.Legacy.TagViewName, environment);
        }

        /// <summary>
        /// Same branch choice as the filters overload, and it also passes the legacy stored
        /// collection name for the default document or tag view. A missing documentSet or tagSet
        /// therefore falls back to that collection rather than returning null.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCPropertyDef> GetNavigationViewPropertyDefs(FenveTor.AssetManagement.Settings.Environment.EnvironmentSet environmentSettings, bool tagNavigationView, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            return !tagNavigationView ? FenveTor.AssetManagement.Models.Utilities.GetNavigationViewPropertyDefs(environmentSettings.documentSet == null ? null : environmentSettings.documentSet.templateView, (FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId)FenveTor.AssetManagement.Settings.Common.Names.Legacy.DocViewName, (FenveTor.AssetManagement.Settings.Common.MeridianStoredPropertyCollectionId)FenveTor.AssetManagement.Settings.Common.Names.Legacy.NameOfStoredPropertyDefCollectionForDefaultDocumentView, environment) : FenveTor.AssetManagement.Models.Utilities.GetNavigationViewPropertyDefs(environmentSettings.tagSet == null ? null : environmentSettings.tagSet.templateView, (FenveTor.AssetManagement.Settings.Common.MeridianNavigationViewDisplayId)FenveTor.AssetManagement.Settings.Common.Names.Legacy.TagViewName, (FenveTor.AssetManagement.Settings.Common.MeridianStoredPropertyCollectionId)FenveTor.AssetManagement.Settings.Common.Names.Legacy.NameOfStoredPropertyDefCollectionForDefaultTagView, environment);
        }

        /// <summary>
        /// Collects the repository's distinct values for the property as strings in a set with
        /// ordinal comparison. Values differing only in case stay separate, as "Pump" and "PUMP"
        /// do, while values whose ToString text is equal collapse into one entry.
        /// </summary>
        public static System.Collections.Generic.HashSet<string> GetDistinctPropertyValues(FenveTor.InnoCielo.Meridian.Server.BCPropertyDef property)
        {
            if (property == null)
            {
                throw new System.ArgumentNullException("property");
            }

            property.Repository.GetDistinctValues(property);
            System.Collections.Generic.HashSet<string> hashSet = new System.Collections.Generic.HashSet<string>(System.StringComparer.Ordinal);

            foreach (object distinctValue in property.Repository.GetDistinctValues(property))
            {
                hashSet.Add(distinctValue.ToString());
            }

            return hashSet;
        }

        /// <summary>
        /// Checks whether the repository's current user holds the control-tag-references privilege
        /// on the object with the given id. A null or empty id throws ArgumentOutOfRangeException
        /// rather than ArgumentNullException.
        /// </summary>
        public static bool IsUserPrivilegedToManageDocumentLinks(string documentId, FenveTor.InnoCielo.Meridian.Server.BCRepository repository)
        {
            if (string.IsNullOrEmpty(documentId))
            {
                throw new System.ArgumentOutOfRangeException("documentId");
            }

            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }

            // The privilege is checked for repository.User, the user of this repository
            // connection, not for an arbitrary user.
            return repository.HasPrivilege(repository.User, documentId, FenveTor.AssetManagement.Common.Names.Privileges.ControlTagReferences.name);
        }

        /// <summary>
        /// Checks the same privilege on the document's own id in the document's own repository, so
        /// the id and repository checks of the overload apply to the document's values.
        /// </summary>
        public static bool IsUserPrivilegedToManageDocumentLinks(FenveTor.InnoCielo.Meridian.Server.BCDocument document)
        {
            if (document == null)
            {
                throw new System.ArgumentNullException("document");
            }

            return FenveTor.AssetManagement.Models.Utilities.IsUserPrivilegedToManageDocumentLinks(document.ID, document.Repository);
        }

        /// <summary>
        /// Same pattern as the link check, using the create-tag privilege on the given folder id;
        /// an empty id throws ArgumentOutOfRangeException.
        /// </summary>
        public static bool IsUserPrivilegedToCreateObjects(string folderId, FenveTor.InnoCielo.Meridian.Server.BCRepository repository)
        {
            if (string.IsNullOrEmpty(folderId))
            {
                throw new System.ArgumentOutOfRangeException("folderId");
            }

            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }

            return repository.HasPrivilege(repository.User, folderId, FenveTor.AssetManagement.Common.Names.Privileges.CreateTag.name);
        }

        /// <summary>
        /// Same pattern, using the view-pages privilege on the given enclosure id.
        /// </summary>
        public static bool IsUserPrivilegedToViewAssetManagementPages(string enclosureId, FenveTor.InnoCielo.Meridian.Server.BCRepository repository)
        {
            if (string.IsNullOrEmpty(enclosureId))
            {
                throw new System.ArgumentOutOfRangeException("enclosureId");
            }

            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }

            return repository.HasPrivilege(repository.User, enclosureId, FenveTor.AssetManagement.Common.Names.Privileges.ViewPages.name);
        }

        /// <summary>
        /// Reads tag2TagReferencesAreVisible from freshly loaded settings. The result is false when
        /// the set, its referenceSet or the nullable flag is absent, so an unset flag counts as not
        /// supported.
        /// </summary>
        public static bool IsTag2TagReferencingSupported(FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            using (FenveTor.AssetManagement.Settings.Common.ISetLoader<FenveTor.AssetManagement.Settings.Environment.EnvironmentSet> setLoader = new FenveTor.AssetManagement.Settings.Environment.Implementation.LegacyPropertyLoader(environment.Repository))
            {
                FenveTor.AssetManagement.Settings.Environment.EnvironmentSet environmentSet = setLoader.Load(true);
                return environmentSet != null && environmentSet.referenceSet != null && environmentSet.referenceSet.tag2TagReferencesAreVisible.HasValue ? environmentSet.referenceSet.tag2TagReferencesAreVisible.Value : false;
            }
        }

        /// <summary>
        /// Resolves a property id of the form set.name to a property definition; only the
        /// environment is required. Examples: "Custom.Cost" gives set Custom and definition Cost,
        /// "Tags.Part.No" gives set Tags and definition Part.No, and "Cost" without a dot uses the
        /// set named Custom. The result is null for an empty id, an unknown set or an unknown
        /// definition.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCPropertyDef GetPropertyDefByName(FenveTor.AssetManagement.Settings.Common.MeridianPropertyId name, FenveTor.InnoCielo.Meridian.Server.BCEnvironment environment)
        {
            if (environment == null)
            {
                throw new System.ArgumentNullException("environment");
            }

            if (!FenveTor.AssetManagement.Settings.Common.MeridianObjectId.IsNullOrEmpty(name))
            {
                // A count of 2 splits at the first dot only, so later dots stay inside the
                // definition name. RemoveEmptyEntries drops empty pieces, which is why the piece
                // count is tested below.
                string[] pieces = ((string)name).Split(new char[] { '.' }, 2, System.StringSplitOptions.RemoveEmptyEntries);

                if (pieces.Length > 0)
                {
                    string propertySetName = pieces.Length == 2 ? pieces[0] : "Custom";
                    string propertyDefName = pieces.Length == 2 ? pieces[1] : pieces[0];

                    using (FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCPropertySet> propertySets = environment.PropertySets)
                    {
                        // IndexOf is checked before each indexer use, so a missing set or
                        // definition leads to the null return instead of reaching the indexer.
                        if (propertySets.IndexOf(propertySetName) >= 0)
                        {
                            // The sets collection, the chosen set and its definitions are disposed
                            // on leaving their blocks; only the returned definition is handed on.
                            using (FenveTor.InnoCielo.Meridian.Server.BCPropertySet propertySet = propertySets[propertySetName])
                            {
                                using (FenveTor.InnoCielo.Meridian.Server.BCCollection<FenveTor.InnoCielo.Meridian.Server.BCPropertyDef> propertyDefs = propertySet.PropertyDefs)
                                {
                                    if (propertyDefs.IndexOf(propertyDefName) >= 0)
                                    {
                                        return propertyDefs[propertyDefName];
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Moves a working copy out of its draft state. doc must not be null. The method returns
        /// nothing, so callers learn of failure only through exceptions, which CreateNewTagDocument
        /// catches in part.
        /// </summary>
        public static void SubmitWorkingCopy(FenveTor.InnoCielo.Meridian.Server.BCDocument doc, string comment)
        {
            if (doc.Repository.WorkIsolationMode)
            {
                // In work isolation mode the draft version is ended with the comment and the
                // workflow is not touched.
                doc.Versionable.EndDraftVersion(FenveTor.InnoCielo.Meridian.Server.EndDraftVersionFlags.dvefNoFlag, comment);
            }
            else
            {
                // Determine the workflow's supported state transition.
                FenveTor.InnoCielo.Meridian.Server.BCDocumentWorkflow wf = doc.Workflow;

                // A workflow paused in error is not stepped through the usual states; it is
                // rerouted instead, as below.
                if ((wf.Status & FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfPausedInError) != 0)
                {
                    // 1/2 Restat the workflow by re-routing it and optionally executing a transition that places the workflow in a state which isn't error-prone.
                    FenveTor.InnoCielo.Meridian.Server.BCDocumentWorkflow restartWf = doc.Workflow;

                    // Only the first transition whose target is a successful state is used. The
                    // workflow is moved to that transition's source state and the transition is
                    // then executed from there. If no transition targets a successful state,
                    // nothing is changed and the workflow stays paused.
                    foreach (FenveTor.InnoCielo.Meridian.Server.BCWorkflowTransition t in restartWf.WorkflowDef.WorkflowTransitions)
                    {
                        if (t.TargetState.Type == FenveTor.InnoCielo.Meridian.Server.WorkflowStateKind.wskSuccessful)
                        {
                            // 2/2 Restart.
                            restartWf.RerouteToState(t.SourceState);
                            restartWf.ExecuteTransition(t);

                            break;
                        }
                    }
                }
                else
                {
                    // The four tests run in a fixed order: to approve, not approved, released,
                    // finished. Each reads PossibleNextStates again after any ChangeState made by
                    // the step before it, so a state reached by one step can allow the next. For
                    // example, a workflow that offers to approve and afterwards released moves
                    // through both in one call. Each test needs the whole flag present in the
                    // mask.
                    if ((wf.PossibleNextStates & FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfToApprove) == FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfToApprove)
                    {
                        // The same comment is recorded on every state change made here, with an
                        // empty string as the last argument.
                        wf.ChangeState(FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfToApprove, comment, string.Empty);
                    }

                    if ((wf.PossibleNextStates & FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfNotApproved) == FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfNotApproved)
                    {
                        wf.ChangeState(FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfNotApproved, comment, string.Empty);
                    }

                    if ((wf.PossibleNextStates & FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfReleased) == FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfReleased)
                    {
                        wf.ChangeState(FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfReleased, comment, string.Empty);
                    }

                    if ((wf.PossibleNextStates & FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfFinished) == FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfFinished)
                    {
                        wf.ChangeState(FenveTor.InnoCielo.Meridian.Server.DocumentWorkflowFlags.dwfFinished, comment, string.Empty);
                    }
                }
            }
        }

        /// <summary>
        /// Finds documents linked to the document named baseDocumentName through docRefType, in the
        /// incoming or outgoing direction. Results are limited to includedDocumentTypes, exclude
        /// the base document itself, and carry the requested property columns. docRefType is not
        /// checked here, but CreateReferencedDocumentsQuery throws ArgumentNullException for it.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCReadOnlyCollection<FenveTor.InnoCielo.Meridian.Server.BCDocument> GetReferencedDocuments(FenveTor.InnoCielo.Meridian.Server.BCRepository repository, string baseDocumentName, FenveTor.InnoCielo.Meridian.Server.BCDocRefType docRefType, System.Collections.Generic.IEnumerable<FenveTor.InnoCielo.Meridian.Server.BCDocumentType> includedDocumentTypes, bool incomingReferences, FenveTor.InnoCielo.Meridian.Server.BCCollectionBase<FenveTor.InnoCielo.Meridian.Server.BCPropertyDef> propertyDefs)
        {
            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }

            if (string.IsNullOrEmpty(baseDocumentName))
            {
                throw new System.ArgumentOutOfRangeException("baseDocumentName");
            }

            if (includedDocumentTypes == null)
            {
                throw new System.ArgumentNullException("includedDocumentTypes");
            }

            if (propertyDefs == null)
            {
                throw new System.ArgumentNullException("propertyDefs");
            }

            // Two queries are combined. The first selects the base document by name and asks only
            // for its referenced documents. The second excludes that name and restricts document
            // types. ExecuteQuery takes the second as the main query and the first as its last
            // argument.
            using (FenveTor.InnoCielo.Meridian.Server.BCSearchQuery referencedDocumentsQuery = FenveTor.AssetManagement.Models.Utilities.CreateReferencedDocumentsQuery(repository, baseDocumentName, docRefType, incomingReferences))
            {
                using (FenveTor.InnoCielo.Meridian.Server.BCSearchQuery complementQuery = FenveTor.AssetManagement.Models.Utilities.CreateReferencedDocumentsExcludingQuery(repository, baseDocumentName, includedDocumentTypes))
                {
                    // Both queries are disposed when their blocks end, after ExecuteQuery has
                    // returned the result collection.
                    return repository.ExecuteQuery(complementQuery, propertyDefs, FenveTor.InnoCielo.Meridian.Server.SortKind.skDefault, referencedDocumentsQuery);
                }
            }
        }

        /// <summary>
        /// Builds a query for documents whose Name property in CommonPropertySet equals
        /// documentName, set to return only the documents referenced through docRefType. Passing
        /// true for incomingReferences selects the incoming direction and false the outgoing one.
        /// The caller disposes the returned query.
        /// </summary>
        private static FenveTor.InnoCielo.Meridian.Server.BCSearchQuery CreateReferencedDocumentsQuery(FenveTor.InnoCielo.Meridian.Server.BCRepository repository, string documentName, FenveTor.InnoCielo.Meridian.Server.BCDocRefType docRefType, bool incomingReferences)
        {
            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }

            if (string.IsNullOrEmpty(documentName))
            {
                throw new System.ArgumentOutOfRangeException("documentName");
            }

            if (docRefType == null)
            {
                throw new System.ArgumentNullException("docRefType");
            }

            FenveTor.InnoCielo.Meridian.Server.BCSearchQuery searchQuery = repository.NewSearchQuery();
            FenveTor.InnoCielo.Meridian.Server.BCPropertyFilter filter = searchQuery.NewPropertyFilter();

            // The name property is looked up in CommonPropertySet on every call; the indexer and
            // GetPropertyDefWithName run before any filter value is set.
            filter.Property = repository.Environment.PropertySets["CommonPropertySet"].GetPropertyDefWithName(FenveTor.AssetManagement.Common.Names.Propeties.Name.name);
            filter.Operator = FenveTor.InnoCielo.Meridian.Server.OperatorKind.opEqual;
            filter.Value = documentName;
            searchQuery.IncludeReferenced = FenveTor.InnoCielo.Meridian.Server.RefInclusionKind.rickReferencedOnly;
            searchQuery.DocRefType = docRefType;
            searchQuery.DocRefDirection = incomingReferences ? FenveTor.InnoCielo.Meridian.Server.RefDirectionKind.rdkIn : FenveTor.InnoCielo.Meridian.Server.RefDirectionKind.rdkOut;
            return searchQuery;
        }

        /// <summary>
        /// Builds the complementary query: documents whose Name differs from documentName,
        /// restricted to each of includedDocumentTypes. An empty sequence adds no type filter at
        /// all. A null sequence is skipped here, although GetReferencedDocuments rejects null
        /// before calling.
        /// </summary>
        private static FenveTor.InnoCielo.Meridian.Server.BCSearchQuery CreateReferencedDocumentsExcludingQuery(FenveTor.InnoCielo.Meridian.Server.BCRepository repository, string documentName, System.Collections.Generic.IEnumerable<FenveTor.InnoCielo.Meridian.Server.BCDocumentType> includedDocumentTypes)
        {
            if (repository == null)
            {
                throw new System.ArgumentNullException("repository");
            }

            if (string.IsNullOrEmpty(documentName))
            {
                throw new System.ArgumentOutOfRangeException("documentName");
            }

            FenveTor.InnoCielo.Meridian.Server.BCSearchQuery searchQuery = repository.NewSearchQuery();
            FenveTor.InnoCielo.Meridian.Server.BCPropertyFilter filter = searchQuery.NewPropertyFilter();

            filter.Property = repository.Environment.PropertySets["CommonPropertySet"].GetPropertyDefWithName(FenveTor.AssetManagement.Common.Names.Propeties.Name.name);
            filter.Operator = FenveTor.InnoCielo.Meridian.Server.OperatorKind.opNotEqual;
            filter.Value = documentName;

            if (includedDocumentTypes != null)
            {
                foreach (FenveTor.InnoCielo.Meridian.Server.BCDocumentType includedDocumentType in includedDocumentTypes)
                {
                    searchQuery.DocumentTypeFilters.Add(includedDocumentType);
                }
            }

            return searchQuery;
        }

        /// <summary>
        /// Finds the ref placeholder for a folder or a document. The result is null when no ref
        /// placeholder document type is configured or found. Otherwise the folder itself, or the
        /// parent folder of any other object, is searched for documents of that type. The first hit
        /// is returned, or null when there is none.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocument GetRefPlaceholder(FenveTor.InnoCielo.Meridian.Server.BCFSObject fsObject)
        {
            FenveTor.InnoCielo.Meridian.Server.BCRepository repository = fsObject.Repository;
            using (FenveTor.InnoCielo.Meridian.Server.BCDocumentType docType = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentType(repository.Environment))
            {
                if (docType == null)
                {
                    return null;
                }

                // A folder argument is searched directly; anything else is replaced by its parent
                // folder, which this method then owns.
                FenveTor.InnoCielo.Meridian.Server.BCFolder folder = (fsObject is FenveTor.InnoCielo.Meridian.Server.BCFolder) ? (FenveTor.InnoCielo.Meridian.Server.BCFolder)fsObject : fsObject.ParentFolder;

                try
                {
                    using (FenveTor.InnoCielo.Meridian.Server.BCSearchQuery searchQuery = repository.NewSearchQuery())
                    {
                        // The search area is the folder's path, and the type filter keeps only ref
                        // placeholder documents.
                        searchQuery.LimitSearchArea(FenveTor.InnoCielo.Meridian.Server.SearchAreaKind.saFSArea, folder.Path);
                        searchQuery.DocumentTypeFilters.Add(docType);

                        using (FenveTor.InnoCielo.Meridian.Server.BCReadOnlyCollection<FenveTor.InnoCielo.Meridian.Server.BCDocument> refPlaceholders = repository.ExecuteQuery(searchQuery))
                        {
                            // When several placeholders match, only the one at index 0 of the
                            // result is returned; the result collection is disposed when the block
                            // ends.
                            return refPlaceholders.Count > 0 ? refPlaceholders[0] : null;
                        }
                    }
                }
                finally
                {
                    // Only a parent folder fetched here is disposed; the caller's own object is
                    // left open.
                    if (folder != fsObject)
                    {
                        folder.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Determines the Id of an automatically loaded ref placeholder by means of a script.
        /// </summary>
        /// <param name="fsObject">The file system object from which the refplaceholder is calculated (it's typically a folder but might also be a document located within a folder).</param>
        /// <param name="getRefPlaceholderIdScriptName">The name of the script that detects an automatically loaded ref placeholder.</param>
        /// <returns>In case of success Id of the ref placeholder, null otherwise.</returns>
        public static string GetRefPlaceholderIdByScript(FenveTor.InnoCielo.Meridian.Server.BCFSObject fsObject, string getRefPlaceholderIdScriptName)
        {
            if (fsObject == null)
            {
                throw new System.ArgumentNullException("fsObject");
            }

            if (string.IsNullOrEmpty(getRefPlaceholderIdScriptName))
            {
                throw new System.ArgumentException("getRefPlaceholderIdScriptName");
            }

            // Without a ref placeholder document type, null is returned before any script runs, so
            // a missing setting never reports a script error.
            FenveTor.InnoCielo.Meridian.Server.BCRepository repository = fsObject.Repository;
            FenveTor.InnoCielo.Meridian.Server.BCDocumentType refPlaceholderDocType = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentType(repository.Environment);

            if (refPlaceholderDocType == null)
            {
                return null;
            }

            // The document type is disposed only after the null check, when the block ends; it is
            // used here only as a precondition.
            using (refPlaceholderDocType)
            {
                // As in GetRefPlaceholder, a document is replaced by its parent folder, and that
                // folder is disposed in the finally block.
                FenveTor.InnoCielo.Meridian.Server.BCFolder folder = (fsObject is FenveTor.InnoCielo.Meridian.Server.BCFolder) ? (FenveTor.InnoCielo.Meridian.Server.BCFolder)fsObject : fsObject.ParentFolder;

                try
                {
                    // The script runs against the folder's metadata through a service provider on
                    // the same repository; both are disposed once the expression has been
                    // evaluated.
                    using (FenveTor.InnoCielo.Meridian.Client.BCServiceProvider serviceProvider = new FenveTor.InnoCielo.Meridian.Client.BCServiceProvider(fsObject.Repository))
                    {
                        using (FenveTor.InnoCielo.Meridian.Scripting.BCSMetadata script = new FenveTor.InnoCielo.Meridian.Scripting.BCSMetadata(serviceProvider, folder))
                        {
                            try
                            {
                                // The as cast turns a result that is not a string into null rather
                                // than an exception.
                                return script.EvaluateScriptExpression(getRefPlaceholderIdScriptName) as string;
                            }
                            catch (System.Exception ex)
                            {
                                // Any failure, including one raised inside the script, is wrapped
                                // with the script name and the folder display name and keeps the
                                // original as the inner exception.
                                throw new FenveTor.AssetManagement.Common.AssetManagementException(string.Format(FenveTor.AssetManagement.Models.AssetManagement_Models.Utilities_ErrorMessage_GetRefPlaceholderIdScriptFailed, getRefPlaceholderIdScriptName, folder.DisplayName), ex);
                            }
                        }
                    }
                }
                finally
                {
                    // The caller's own folder stays open; only a parent folder fetched here is
                    // disposed.
                    if (folder != fsObject)
                    {
                        folder.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Determines an automatically loaded ref placeholder by means of a script.
        /// </summary>
        /// <param name="fsObject">The file system object from which the refplaceholder is calculated (it's typically a folder but might also be a document located within a folder).</param>
        /// <param name="getRefPlaceholderIdScriptName">The name of the script that detects an automatically loaded ref placeholder.</param>
        /// <returns>In case of success the ref placeholder document, null otherwise.</returns>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocument GetRefPlaceholderByScript(FenveTor.InnoCielo.Meridian.Server.BCFSObject fsObject, string getRefPlaceholderIdScriptName)
        {
            if (fsObject == null)
            {
                throw new System.ArgumentNullException("fsObject");
            }

            if (string.IsNullOrEmpty(getRefPlaceholderIdScriptName))
            {
                throw new System.ArgumentException("getRefPlaceholderIdScriptName");
            }

            // A null or empty id, which also arises when no placeholder document type is
            // configured, makes the method return null without touching the repository.
            string refPlaceholderId = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderIdByScript(fsObject, getRefPlaceholderIdScriptName);

            if (string.IsNullOrEmpty(refPlaceholderId))
            {
                return null;
            }

            // The id is resolved to a repository object. Only a document is returned; any other
            // kind of object is disposed here rather than handed back.
            FenveTor.InnoCielo.Meridian.Server.BCFSObject refPlaceholderObject = fsObject.Repository.GetFSObject(refPlaceholderId);
            FenveTor.InnoCielo.Meridian.Server.BCDocument refPlaceholderDocument = (refPlaceholderObject is FenveTor.InnoCielo.Meridian.Server.BCDocument) ? (FenveTor.InnoCielo.Meridian.Server.BCDocument)refPlaceholderObject : null;

            if (!(refPlaceholderObject is FenveTor.InnoCielo.Meridian.Server.BCDocument) && refPlaceholderObject != null)
            {
                refPlaceholderObject.Dispose();
                refPlaceholderObject = null;
            }

            return refPlaceholderDocument;
        }

        /// <summary>
        /// Document-only variant of GetRefPlaceholder that always searches the document's parent
        /// folder and disposes it afterwards. The result is null when the placeholder type is unset
        /// or not found, or when the folder holds no document of that type.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocument GetRefPlaceholder(FenveTor.InnoCielo.Meridian.Server.BCDocument document)
        {
            FenveTor.InnoCielo.Meridian.Server.BCRepository repository = document.Repository;
            using (FenveTor.InnoCielo.Meridian.Server.BCDocumentType docType = FenveTor.AssetManagement.Models.Utilities.GetRefPlaceholderDocumentType(repository.Environment))
            {
                if (docType == null)
                {
                    return null;
                }

                using (FenveTor.InnoCielo.Meridian.Server.BCFolder folder = document.ParentFolder)
                {
                    using (FenveTor.InnoCielo.Meridian.Server.BCSearchQuery searchQuery = repository.NewSearchQuery())
                    {
                        // Same search as the folder variant: limited to the folder's path and to
                        // the placeholder document type, taking the first hit.
                        searchQuery.LimitSearchArea(FenveTor.InnoCielo.Meridian.Server.SearchAreaKind.saFSArea, folder.Path);
                        searchQuery.DocumentTypeFilters.Add(docType);

                        using (FenveTor.InnoCielo.Meridian.Server.BCReadOnlyCollection<FenveTor.InnoCielo.Meridian.Server.BCDocument> refPlaceholders = repository.ExecuteQuery(searchQuery))
                        {
                            return refPlaceholders.Count > 0 ? refPlaceholders[0] : null;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creates a tag document in folder, runs the client's new-document wizard on it, then
        /// tries to submit it. tagId and tagType are stored in the properties named by
        /// idPropertyName and objectIndicationPropertyName before the wizard runs, each only when
        /// non-empty. newDocFlags goes to the wizard and is replaced through the ref parameter by
        /// the flags it returns.
        /// </summary>
        public static FenveTor.InnoCielo.Meridian.Server.BCDocument CreateNewTagDocument(FenveTor.InnoCielo.Meridian.Server.BCFolder folder, FenveTor.InnoCielo.Meridian.Server.BCDocumentType tagDocumentType, FenveTor.InnoCielo.Meridian.Client.BCServiceProvider services, ref FenveTor.InnoCielo.Meridian.Client.NewDocFlags newDocFlags, string documentName, string tagId, string idPropertyName, string tagType, string objectIndicationPropertyName, System.Windows.Forms.IWin32Window hostWindow)
        {
            if (folder == null)
            {
                throw new System.ArgumentNullException("folder");
            }

            // The document is created before the try block, so a failure in NewDocument itself
            // triggers no cleanup and reaches the caller unwrapped.
            FenveTor.InnoCielo.Meridian.Server.BCDocument newTagDocument = folder.NewDocument(tagDocumentType);

            try
            {
                FenveTor.InnoCielo.Meridian.Server.BCRepository repository = newTagDocument.Repository;
                // Initialize the new document sufficiently so as to trigger the new document wizard.
                if (!string.IsNullOrEmpty(tagId))
                {
                    // Properties are written through the repository, and for a null or empty tag
                    // id the id property is left as the document was created.
                    repository.SavePropertyValue(newTagDocument, idPropertyName, tagId);
                }

                if (!string.IsNullOrEmpty(tagType))
                {
                    repository.SavePropertyValue(newTagDocument, objectIndicationPropertyName, tagType);
                }

                // Trigger the new document wizard.
                using (FenveTor.InnoCielo.Meridian.Client.BCObjectExtender extender = new FenveTor.InnoCielo.Meridian.Client.BCObjectExtender(newTagDocument, services, hostWindow))
                {
                    try
                    {
                        // The wizard gets the requested name and folder; the flags it returns
                        // overwrite the caller's value even if a later step fails.
                        newDocFlags = extender.RunNewWizard(documentName, folder, newDocFlags);
                    }
                    catch (FenveTor.InnoCielo.Meridian.MeridianException)
                    {
                        throw;
                    }
                }

                // Submit the new document.
                try
                {
                    // A MeridianException from SubmitWorkingCopy is swallowed below, so the
                    // document is kept and returned unsubmitted. Exceptions of other types reach
                    // the outer handler and remove the document.
                    FenveTor.AssetManagement.Models.Utilities.SubmitWorkingCopy(newTagDocument, string.Empty);
                }
                catch (FenveTor.InnoCielo.Meridian.MeridianException)
                {
                    // The new document is NOT considered a failure, it's just NOT published.
                    // In case of a faultless return of CreateNewTagDocument the UI will switch to browsing mode and show the new document selected and activated. Depending on the workflow settings the new document will not be published on execution of the new document wizard.
                    // Besides the UI will afterwards show the "Publish ?" dialog offering the user the opportunity to submit the document.
                }
            }
            catch (System.Exception ex)
            {
                try
                {
                    // Rollback deletes the half-made document from the folder by id. A
                    // MeridianException from the delete is ignored, so the original error is the
                    // one reported.
                    folder.DeleteFSObjectWithID(newTagDocument.ID);
                }
                catch (FenveTor.InnoCielo.Meridian.MeridianException)
                {
                    // Ignore delete failure
                }

                if (newTagDocument != null)
                {
                    newTagDocument.Dispose();
                    newTagDocument = null;
                }

                // An AssetManagementException is rethrown unchanged with its message. Any other
                // exception is wrapped with the generic creation-failed message and kept as the
                // inner exception.
                if (ex is FenveTor.AssetManagement.Common.AssetManagementException)
                {
                    throw;
                }
                else
                {
                    throw new FenveTor.AssetManagement.Common.AssetManagementException(FenveTor.AssetManagement.Models.AssetManagement_Models.AutoCadTagSynchronizerPresenter_ErrorMsg_NewObjectCreationFailed, ex);
                }
            }

            // Reached only on success. The returned document is still open, and the caller takes
            // over disposing it.
            return newTagDocument;
        }
    }
}
