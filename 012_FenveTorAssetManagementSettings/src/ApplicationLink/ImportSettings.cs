/*
 * Holds an upload handler, a path and a document type id for imports, with value equality in the
 * == operator that != and both Equals overloads reuse. Strings compare ordinally; the document
 * type compares through its own type's == operator. The hash uses only the document type and is 0
 * when it is null, so settings that differ only in handler or path share a hash.
 */
using System;
using System.IO;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;
using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class ImportSettings
    {
        public string UploadHandler {get; private set;}

		public string Path {get; private set;}

		public MeridianDocumentTypeId DocumentType {get; private set;}

        public ImportSettings()
        {
            UploadHandler = null;
			Path = null;
			DocumentType = null;
        }

        public ImportSettings( string uploadHandler, string path, MeridianDocumentTypeId documentType)
        {
            UploadHandler = uploadHandler;
            Path = path;
            DocumentType = documentType;
        }

        /// <summary>
        /// A null source leaves all three values null.
        /// </summary>
        public ImportSettings( ImportSettings source )
            :this()
        {
            if(source != null)
            {
                UploadHandler = source.UploadHandler;
				Path = source.Path;
				DocumentType = source.DocumentType;
			}
        }

        /// <summary>
        /// Returns true for the same reference or both null. Otherwise UploadHandler and Path must
        /// match ordinally, so paths that differ only in case or separator style count as
        /// different, and DocumentType must pass its own ==.
        /// </summary>
        public static bool operator==( ImportSettings left, ImportSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.UploadHandler, right.UploadHandler ) == 0) &&
                    (String.CompareOrdinal( left.Path, right.Path ) == 0) &&
                    (left.DocumentType == right.DocumentType)

                );
        }

        public static bool operator !=( ImportSettings left, ImportSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            ImportSettings settings = obj as ImportSettings;
            return settings != null &&
                   Equals( settings );
        }

        public virtual bool Equals( ImportSettings settings )
        {
            return this == settings;
        }

        public override int GetHashCode()
        {
            return (DocumentType != null) ? DocumentType.GetHashCode() : 0;
        }
    }
}
