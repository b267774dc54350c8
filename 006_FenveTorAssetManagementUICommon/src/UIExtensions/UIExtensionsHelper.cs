using FenveTor.InnoCielo.Meridian;
using FenveTor.InnoCielo.Meridian.Design;
using FenveTor.InnoCielo.Meridian.Server;
using FenveTor.InnoCielo.Interop.AMOm;
using FenveTor.InnoCielo.Interop.AMEdm;
using System;
using System.Collections.Generic;
using System.Reflection;

namespace FenveTor.AssetManagement.UICommon.UIExtensions
{
    /// <summary>
    /// Static helpers that attach a UI extension to document and folder types, or detach it from
    /// them. Each type object taken from an enumeration is released in a finally block, even when
    /// the loop skips it.
    /// </summary>
    public static class UIExtensionsHelper
    {
        #region Add/Remove

        /// <summary>
        /// Adds the UI extension to all document class types except document class types of which ids are given with
        /// <paramref name="idsOfNotApplicableDocumentTypes"/>.
        /// </summary>
        /// <param name="extension">Represents <see cref="BCComRef"/> to register to document types.</param>
        /// <param name="idsOfNotApplicableDocumentTypes">Represents not applicable document types (can be <c>null</c>).</param>
        /// <param name="environment">Environment.</param>
        public static void AddToDocTypes(BCComRef extension, IEnumerable<string> idsOfNotApplicableDocumentTypes, BCEnvironment environment)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            if (environment == null)
            {
                throw new ArgumentNullException("environment");
            }

            // Type ids are matched case-insensitively, so "Drawing" and "DRAWING" exclude the same
            // type. A null argument leaves the set null.
            var idsOfNotApplicableDocumentTypesSet = idsOfNotApplicableDocumentTypes != null
                ? new HashSet<string>(idsOfNotApplicableDocumentTypes, StringComparer.OrdinalIgnoreCase)
                : null;

            // An empty exclusion list is treated the same as null, so every eligible type gets the
            // extension.
            if (idsOfNotApplicableDocumentTypesSet != null && idsOfNotApplicableDocumentTypesSet.Count <= 0)
            {
                idsOfNotApplicableDocumentTypesSet = null;
            }

            #region documents

            foreach (BCDocumentType documentType in environment.DocumentTypes)
            {
                try
                {
                    // Types whose name starts with an underscore are never given the extension,
                    // whether or not they appear in the exclusion list.
                    if (documentType.Name.StartsWith("_"))
                    {
                        continue;
                    }

                    if (idsOfNotApplicableDocumentTypesSet != null && idsOfNotApplicableDocumentTypesSet.Contains(documentType.ID))
                    {
                        continue;
                    }

                    BCExtension.AddExtensionToDocumentType(environment, extension, documentType);
                }
                finally
                {
                    // Runs on the skip paths too, so each enumerated type is released exactly
                    // once.
                    Utils.DisposeOrRelease(documentType, null);
                }
            }

            #endregion

        }

        /// <summary>
        /// Adds the UI extension to all folder types except folder types of which ids are given with
        /// <paramref name="idsOfNotApplicableFolderTypes"/>.
        /// </summary>
        /// <param name="extension">Represents <see cref="BCComRef"/> to register to folder types.</param>
        /// <param name="idsOfNotApplicableFolderTypes">Represents not applicable folder types (can be null).</param>
        /// <param name="environment">Environment.</param>
        public static void AddToFolderTypes(BCComRef extension, IEnumerable<string> idsOfNotApplicableFolderTypes, BCEnvironment environment)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            if (environment == null)
            {
                throw new ArgumentNullException("environment");
            }

            var idsOfNotApplicableFolderTypesSet = idsOfNotApplicableFolderTypes != null
                ? new HashSet<string>(idsOfNotApplicableFolderTypes, StringComparer.OrdinalIgnoreCase)
                : null;

            // As with document types, an empty exclusion list means no folder type is excluded.
            if (idsOfNotApplicableFolderTypesSet != null && idsOfNotApplicableFolderTypesSet.Count <= 0)
            {
                idsOfNotApplicableFolderTypesSet = null;
            }

            #region folders

            foreach (BCFolderType folderType in environment.FolderTypes)
            {
                try
                {
                    // Unlike document types, folder types are not filtered by a leading
                    // underscore, so only the exclusion list can skip one.
                    if (idsOfNotApplicableFolderTypesSet != null && idsOfNotApplicableFolderTypesSet.Contains(folderType.ID))
                    {
                        continue;
                    }

                    BCExtension.AddExtensionToFolderType(environment, extension, folderType);
                }
                finally
                {
                    Utils.DisposeOrRelease(folderType, null);
                }
            }

            #endregion
        }

        /// <summary>
        /// Remove all registrations from all document and folder types on the specified extension.
        /// </summary>
        /// <param name="extension">Represents UI <see cref="BCComRef"/> to operate on.</param>
        public static void RemoveDocTypeAssociations(BCComRef extension)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            // Detaches from document types, then folder types, then any remaining owning classes.
            // An exception in an earlier step stops the later ones from running.
            RemoveFromAllDocTypes(extension);
            RemoveFromAllFolderTypes(extension);
            RemoveFromAllOwningClasses(extension);
        }

        /// <summary>
        /// Removes the specified UI extension from all document types (or registered document types).
        /// </summary>
        /// <param name="extension">Represents extension (<see cref="BCComRef"/>) to remove from DocTypes class(es).</param>
        public static void RemoveFromAllDocTypes(BCComRef extension)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            #region documents
            foreach (BCDocumentType documentType in extension.Repository.Environment.DocumentTypes)
            {
                try
                {
                    // Underscore-prefixed document types are skipped here as well, so removal
                    // covers the same set of types that AddToDocTypes can reach.
                    if (documentType.Name.StartsWith("_"))
                    {
                        continue;
                    }

                    RemoveFromDocType(extension.Name, documentType);
                }
                finally
                {
                    Utils.DisposeOrRelease(documentType, null);
                }
            }
            #endregion
        }

        private static void RemoveFromDocType(string extensionName, BCDocumentType documentType)
        {
            if (String.IsNullOrEmpty(extensionName))
            {
                throw new ArgumentOutOfRangeException("extensionName");
            }

            if (documentType == null)
            {
                throw new ArgumentNullException("documentType");
            }

            // Reads the non-public "TheDocumentType" property by reflection to reach the
            // underlying COM document type. If that property is renamed or removed, GetProperty
            // returns null and this line throws a NullReferenceException.
            var documentEdmType = (IAMDocumentType6)typeof(BCDocumentType).GetProperty("TheDocumentType",
                BindingFlags.NonPublic | BindingFlags.Instance).GetValue(documentType, null);

            try
            {
                IAMTableViewCollection localUiExtensions = documentEdmType.LocalUIExtensions;

                try
                {
                    // Remove takes its key by ref as an object, so the name is boxed into a local
                    // first.
                    object extName = extensionName;
                    localUiExtensions.Remove(ref extName);
                }
                catch
                {
                    // MFC assert may happen, so ignore any exceptions
                }
                finally
                {
                    // The collection and the document type are released in nested finally blocks,
                    // innermost first, so both are freed even when Remove fails.
                    Utils.DisposeOrRelease(null, localUiExtensions);
                }
            }
            finally
            {
                Utils.DisposeOrRelease(null, documentEdmType);
            }
        }

        /// <summary>
        /// Removes the specified UI extension from all folder types (or registered folder types).
        /// </summary>
        /// <param name="extension">Represents extension.</param>
        public static void RemoveFromAllFolderTypes(BCComRef extension)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            #region folders
            foreach (BCFolderType folderType in extension.Repository.Environment.FolderTypes)
            {
                try
                {
                    RemoveFromFolderType(extension.Name, folderType);
                }
                finally
                {
                    Utils.DisposeOrRelease(folderType, null);
                }
            }
            #endregion
        }

        private static void RemoveFromFolderType(string extensionName, BCFolderType folderType)
        {
            if (String.IsNullOrEmpty(extensionName))
            {
                throw new ArgumentOutOfRangeException("extensionName");
            }

            if (folderType == null)
            {
                throw new ArgumentNullException("folderType");
            }

            // Same reflection approach as for document types, here reading the non-public
            // "TheFolderType" property.
            var folderEdmType = (IAMFolderType)typeof(BCFolderType).GetProperty("TheFolderType",
                BindingFlags.NonPublic | BindingFlags.Instance).GetValue(folderType, null);

            try
            {
                // Folder types keep their UI extensions on the associated class, not on a local
                // collection as document types do.
                IAMClass amClass = folderEdmType.AMClass;
                try
                {
                    IAMTableViewCollection uiExtensions = amClass.UIExtensions;
                    try
                    {
                        object extName = extensionName;
                        uiExtensions.Remove(ref extName);
                    }
                    catch
                    {
                        // MFC assert may happen, so ignore any exceptions
                    }
                    finally
                    {
                        Utils.DisposeOrRelease(null, uiExtensions);
                    }

                }
                finally
                {
                    Utils.DisposeOrRelease(null, amClass);
                }
            }
            finally
            {
                Utils.DisposeOrRelease(null, folderEdmType);
            }
        }

        /// <summary>
        /// Removes the specified UI extension from all owning classes.
        /// </summary>
        /// <param name="extension">Represents <see cref="BCComRef"/> to remove.</param>
        private static void RemoveFromAllOwningClasses(BCComRef extension)
        {
            if (extension == null)
            {
                throw new ArgumentNullException("extension");
            }

            object extensionNameObj = extension.Name;
            // Iterates over a copy, so removing the extension cannot change the OwningClasses
            // sequence while it is being enumerated.
            foreach (BCClass owningClass in new List<BCClass>(extension.OwningClasses))
            {
                // Unlike the per-type removals, exceptions from Remove are not caught here. The
                // first failure ends the loop and leaves the remaining classes registered.
                try
                {
                    ((IAMClass)owningClass.UnderlyingObject).UIExtensions.Remove(ref extensionNameObj);
                }
                finally
                {
                    Utils.DisposeOrRelease(owningClass, null);
                }
            }
        }

        /// <summary>
        /// Retrieves the <see cref="BCComRef"/> with the given name.
        /// </summary>
        /// <param name="name">Display name of object. Not null or empty.</param>
        /// <param name="environment">Environment to search for object.</param>
        /// <returns>Registered object in the given environment with the given display name.</returns>
        public static BCComRef GetUIExtensionByName(string name, BCEnvironment environment)
        {
            if (String.IsNullOrEmpty(name))
            {
                throw new ArgumentOutOfRangeException("name");
            }

            if (environment == null)
            {
                throw new ArgumentNullException("environment");
            }

            BCComRef comRef = null;

            // Names are compared case-insensitively, and the first match wins.
            foreach (BCComRef amuiExtension in environment.UIExtensionRefs)
            {
                if (String.Compare(amuiExtension.Name, name, StringComparison.OrdinalIgnoreCase) == 0)
                {
                    comRef = amuiExtension;
                    break;
                }

                // Only non-matching entries are released. The match is returned unreleased, so the
                // caller owns it and must release it. Returns null when nothing matches.
                Utils.DisposeOrRelease(amuiExtension, null);
            }

            return comRef;
        }

        #endregion
    }
}
