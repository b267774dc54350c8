/*
 * Holds a system name and version, settable only through the constructors, with ordinal value
 * equality over both. The != operator and both Equals overloads delegate to the == operator.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class AmSystemSettings
    {
        public string Name {get; private set;}
		public string Version {get; private set;}

        public AmSystemSettings()
        {
            Name = null;
			Version = null;
        }

        public AmSystemSettings( string name, string version)
        {
            Name = name;
            Version = version;
        }

        public AmSystemSettings( AmSystemSettings source )
            :this()
        {
            if(source != null)
            {
                Name = source.Name;
                Version = source.Version;
			}
        }

        /// <summary>
        /// Returns true for the same reference or both null; otherwise both must be non-null and
        /// Name and Version must each match ordinally.
        /// </summary>
        public static bool operator==( AmSystemSettings left, AmSystemSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.Name, right.Name ) == 0) &&
                    (String.CompareOrdinal( left.Version, right.Version ) == 0)

                );
        }

        public static bool operator !=( AmSystemSettings left, AmSystemSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            AmSystemSettings amSystem = obj as AmSystemSettings;
            return amSystem != null &&
                   Equals( amSystem );
        }

        public virtual bool Equals( AmSystemSettings amSystem )
        {
            return this == amSystem;
        }

        /// <summary>
        /// Concatenation treats a null part as empty, so an instance with both values null still
        /// hashes without throwing. Equal instances build the same string and so the same hash.
        /// </summary>
        public override int GetHashCode()
        {
            return (Name + Version).GetHashCode();
        }
    }
}
