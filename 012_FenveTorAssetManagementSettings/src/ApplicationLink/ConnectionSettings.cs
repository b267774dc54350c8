/*
 * Holds four connection values, two of them nullable flags where null means unset, with copy
 * constructors and value equality routed through the == operator. Nullable flags compare with
 * lifted ==, so null equals only null and false differs from null. The hash uses RootUrl alone and
 * returns 0 for null or empty, so equal instances hash alike.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class ConnectionSettings
    {
        public bool? UseDocumentsProperties { get; private set; }

		public string RootUrl { get; private set; }

		public bool? UseObjectSiteSeparator { get; private set; }

		public string ObjectSiteSeparator { get; private set; }

        /// <summary>
        /// Leaves every value unset.
        /// </summary>
        public ConnectionSettings()
        {
            UseDocumentsProperties = null;
			RootUrl = null;
					UseObjectSiteSeparator = null;
			ObjectSiteSeparator = null;
        }

        public ConnectionSettings( bool? useDocumentsProperties, string rootUrl, bool? useObjectSiteSeparator, string objectSiteSeparator)
        {
            UseDocumentsProperties = useDocumentsProperties;
            RootUrl = rootUrl;
            UseObjectSiteSeparator = useObjectSiteSeparator;
            ObjectSiteSeparator = objectSiteSeparator;
        }

        /// <summary>
        /// A null source yields an instance with every value unset, as the chained constructor
        /// leaves it.
        /// </summary>
        public ConnectionSettings( ConnectionSettings source )
            :this()
        {
            if(source != null)
            {
                UseDocumentsProperties = source.UseDocumentsProperties;
				RootUrl = source.RootUrl;
				UseObjectSiteSeparator = source.UseObjectSiteSeparator;
				ObjectSiteSeparator = source.ObjectSiteSeparator;
			}
        }

        /// <summary>
        /// Apart from the same-reference and both-null cases, all four values must match. The flags
        /// compare by lifted bool? equality and the strings ordinally, so a RootUrl that differs
        /// only in letter case makes the settings unequal.
        /// </summary>
        public static bool operator==( ConnectionSettings left, ConnectionSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (left.UseDocumentsProperties == right.UseDocumentsProperties) &&
                    (String.CompareOrdinal( left.RootUrl, right.RootUrl ) == 0) &&
                    (left.UseObjectSiteSeparator == right.UseObjectSiteSeparator) &&
                    (String.CompareOrdinal( left.ObjectSiteSeparator, right.ObjectSiteSeparator ) == 0)

                );
        }

        public static bool operator !=( ConnectionSettings left, ConnectionSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            ConnectionSettings settings = obj as ConnectionSettings;
            return settings != null &&
                   Equals( settings );
        }

        public virtual bool Equals( ConnectionSettings settings )
        {
            return this == settings;
        }

        /// <summary>
        /// Null and empty RootUrl both hash to 0 while comparing unequal ordinally; this only makes
        /// their hashes collide.
        /// </summary>
        public override int GetHashCode()
        {
            return !(String.IsNullOrEmpty( RootUrl )) ? RootUrl.GetHashCode() : 0;
        }
    }
}
