/*
 * Holds one account mapping as three strings whose setters are private, so values are set only
 * through the constructors. Equality is defined once in the == operator, and !=, both Equals
 * overloads and list comparisons elsewhere all route through it, so a change there changes every
 * equality check. The hash uses only MeridianUser, so equal mappings always hash alike.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class AccountMappingSettings
    {
        public string MeridianUser { get; private set; }

		public string User { get; private set; }

		public string Password { get; private set; }

        public AccountMappingSettings()
        {
            MeridianUser = null;
			User = null;
			Password = null;
        }

        public AccountMappingSettings( string meridianUser, string user, string password)
        {
            MeridianUser = meridianUser;
            User = user;
            Password = password;
        }

        /// <summary>
        /// Copying a null source leaves all three properties null, as the chained parameterless
        /// constructor set them.
        /// </summary>
        public AccountMappingSettings( AccountMappingSettings source )
            :this()
        {
            if(source != null)
            {
                MeridianUser = source.MeridianUser;
                User = source.User;
				Password = source.Password;
			}
        }

        /// <summary>
        /// Returns true when both are the same reference or both are null. Otherwise both must be
        /// non-null and all three strings must match ordinally, where two nulls match and null
        /// never matches a non-null string. The casts to object keep the null checks from calling
        /// this operator again.
        /// </summary>
        public static bool operator==( AccountMappingSettings left, AccountMappingSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (left.MeridianUser == right.MeridianUser) &&
                    (String.CompareOrdinal( left.User, right.User ) == 0) &&
                    (String.CompareOrdinal( left.Password, right.Password ) == 0)

                );
        }

        public static bool operator !=( AccountMappingSettings left, AccountMappingSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            AccountMappingSettings mapping = obj as AccountMappingSettings;
            return mapping != null &&
                   Equals( mapping );
        }

        public virtual bool Equals( AccountMappingSettings mapping )
        {
            return this == mapping;
        }

        public override int GetHashCode()
        {
            return (MeridianUser != null ? MeridianUser.GetHashCode() : 0);
        }
    }
}
