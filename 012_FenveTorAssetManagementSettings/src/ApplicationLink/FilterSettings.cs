/*
 * Holds one filter definition: a property id, an object type, several string options, an optional
 * character count and two optional flags, all set only through the constructors. Value equality
 * lives in the == operator, which != and both Equals overloads reach. It compares the property id
 * with its type's == operator, strings ordinally and nullable values with lifted ==. The hash
 * combines only the property id, converted to a string, and the object type, a subset of what
 * equality compares, so equal filters hash alike.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;
using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class FilterSettings
    {
        public MeridianPropertyId MeridianProperty {get; private set;}

		public string ObjectType {get; private set;}

		public string Argument {get; private set;}

		public ushort? SignificantCharactersCount {get; private set;}

		public string Criteria {get; private set;}

		public string LookupQuery {get; private set;}

		public bool? UseSiteId {get; private set;}

		public bool? IgnoreSiteId {get; private set;}

		public string SiteSeparator {get; private set;}

        /// <summary>
        /// Leaves every value null, which for the count and the two flags means unset.
        /// </summary>
        public FilterSettings()
        {
            MeridianProperty = null;
			ObjectType = null;
			Argument = null;
			SignificantCharactersCount = null;
			Criteria = null;
			LookupQuery = null;
			UseSiteId = null;
			IgnoreSiteId = null;
			SiteSeparator = null;
        }

        /// <summary>
        /// Stores each argument as given, without validation or normalisation.
        /// </summary>
        public FilterSettings( MeridianPropertyId meridianProperty, string objectType, string argument, ushort? significantCharactersCount, string criteria, string lookupQuery, bool? useSiteId, bool? ignoreSiteId, string siteSeparator)
        {
            MeridianProperty = meridianProperty;
            ObjectType = objectType;
            Argument = argument;
            SignificantCharactersCount = significantCharactersCount;
            Criteria = criteria;
            LookupQuery = lookupQuery;
            UseSiteId = useSiteId;
            IgnoreSiteId = ignoreSiteId;
            SiteSeparator = siteSeparator;
        }

        /// <summary>
        /// A null source yields the all-unset instance from the chained constructor; otherwise
        /// every value is assigned as is.
        /// </summary>
        public FilterSettings( FilterSettings source )
            :this()
        {
            if(source != null)
            {
                MeridianProperty = source.MeridianProperty;
				ObjectType = source.ObjectType;
				Argument = source.Argument;
				SignificantCharactersCount = source.SignificantCharactersCount;
				Criteria = source.Criteria;
				LookupQuery = source.LookupQuery;
				UseSiteId = source.UseSiteId;
				IgnoreSiteId = source.IgnoreSiteId;
				SiteSeparator = source.SiteSeparator;
			}
        }

        /// <summary>
        /// Checks the fields in declaration order and stops at the first mismatch. Example: two
        /// filters alike except for SignificantCharactersCount 4 versus null are unequal, because
        /// lifted ushort? equality lets null match only null.
        /// </summary>
        public static bool operator==( FilterSettings left, FilterSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (left.MeridianProperty == right.MeridianProperty) &&
                    (String.CompareOrdinal( left.ObjectType, right.ObjectType ) == 0) &&
                    (String.CompareOrdinal( left.Argument, right.Argument ) == 0) &&
                    (left.SignificantCharactersCount == right.SignificantCharactersCount) &&
                    (String.CompareOrdinal( left.Criteria, right.Criteria ) == 0) &&
                    (String.CompareOrdinal( left.LookupQuery, right.LookupQuery ) == 0) &&
                    (left.UseSiteId == right.UseSiteId) &&
                    (left.IgnoreSiteId == right.IgnoreSiteId) &&
                    (String.CompareOrdinal( left.SiteSeparator, right.SiteSeparator ) == 0)

                );
        }

        public static bool operator !=( FilterSettings left, FilterSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            FilterSettings filter = obj as FilterSettings;
            return filter != null &&
                   Equals( filter );
        }

        public virtual bool Equals( FilterSettings filter )
        {
            return this == filter;
        }

        /// <summary>
        /// A null ObjectType adds nothing to the concatenation, so null and empty object types with
        /// the same property give the same hash.
        /// </summary>
        public override int GetHashCode()
        {
            return ((string)MeridianProperty + ObjectType).GetHashCode();
        }
    }
}
