/*
 * Groups the settings of one named application link: single settings objects plus six lists of
 * entries, with a copy constructor and value equality. Equality compares each single setting with
 * that type's own == operator. It compares each list with ListsAreEqual, which matches elements
 * one by one in order, so the same entries in a different order are unequal. The != operator and
 * both Equals overloads delegate to ==, and the hash uses only Name.
 */
using System;
using System.Collections.Generic;

using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class ApplicationLinkSet
    {
        public String Name { get; set; }
        public AmSystemSettings System { get; set; }
        public DBSettings DB { get; set; }
        public ConnectionSettings Connection { get; set; }
        public ImportSettings Import { get; set; }
        public IList<AccountMappingSettings> AccountMappings { get; set; }
        public IList<MeridianReferenceTypeDisplayId> ReferenceTypes { get; set; }
        public IList<RwoColumn> RwoColumns { get; set; }
        public IList<FilterSettings> Filters { get; set; }
        public IList<OutputDeviceSettings> OutputDevices { get; set; }
        public IList<OutputDriverSettings> OutputDrivers { get; set; }

        /// <summary>
        /// Leaves every property null, including the lists; equality treats a null list as unequal
        /// to any list, even an empty one.
        /// </summary>
        public ApplicationLinkSet()
        {
        }

        public ApplicationLinkSet( String name )
            : this()
        {
            Name = name;
        }

        /// <summary>
        /// Copies the single settings by reference, so the copy shares those objects with the
        /// source. Each non-null list is copied into a new List, so adding or removing entries on
        /// one set does not affect the other, though the entries themselves are shared. A null list
        /// stays null.
        /// </summary>
        public ApplicationLinkSet( ApplicationLinkSet source )
        {
            Name = source.Name;
            System = source.System;
            DB = source.DB;
            Connection = source.Connection;
            Import = source.Import;

            if(source.AccountMappings != null)
            {
                AccountMappings = new List<AccountMappingSettings>( source.AccountMappings );
            }
            if(source.ReferenceTypes != null)
            {
                ReferenceTypes = new List<MeridianReferenceTypeDisplayId>( source.ReferenceTypes );
            }
            if(source.RwoColumns != null)
            {
                RwoColumns = new List<RwoColumn>( source.RwoColumns );
            }
            if(source.Filters != null)
            {
                Filters = new List<FilterSettings>( source.Filters );
            }
            if(source.OutputDevices != null)
            {
                OutputDevices = new List<OutputDeviceSettings>( source.OutputDevices );
            }
            if(source.OutputDrivers != null)
            {
                OutputDrivers = new List<OutputDriverSettings>( source.OutputDrivers );
            }
        }

        /// <summary>
        /// Compares Name ordinally and then each member in declaration order, stopping at the first
        /// mismatch. The single settings use their own == overloads, under which two nulls are
        /// equal.
        /// </summary>
        public static bool operator ==( ApplicationLinkSet left, ApplicationLinkSet right )
        {
            return ReferenceEquals( left, right ) ||
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.Name, right.Name ) == 0) &&
                    (left.System == right.System) &&
                    (left.DB == right.DB) &&
                    (left.Connection == right.Connection) &&
                    (left.Import == right.Import) &&
                    ListsAreEqual( left.AccountMappings, right.AccountMappings ) &&
                    ListsAreEqual( left.ReferenceTypes, right.ReferenceTypes ) &&
                    ListsAreEqual( left.RwoColumns, right.RwoColumns ) &&
                    ListsAreEqual( left.Filters, right.Filters ) &&
                    ListsAreEqual( left.OutputDevices, right.OutputDevices ) &&
                    ListsAreEqual( left.OutputDrivers, right.OutputDrivers )
                );
        }

        public static bool operator !=( ApplicationLinkSet left, ApplicationLinkSet right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            ApplicationLinkSet applicationLinkSet = obj as ApplicationLinkSet;
            return applicationLinkSet != null &&
                   Equals( applicationLinkSet );
        }

        public virtual bool Equals( ApplicationLinkSet applicationLinkSet )
        {
            return this == applicationLinkSet;
        }

        /// <summary>
        /// Null and empty names both hash to 0; equal sets have ordinally equal names and so equal
        /// hashes.
        /// </summary>
        public override int GetHashCode()
        {
            return !(String.IsNullOrEmpty( Name )) ? Name.GetHashCode() : 0;
        }

        /// <summary>
        /// Lists are equal when they are the same object, including both null, or have the same
        /// count and pairwise equal elements in order. The static object.Equals used here returns
        /// true for two null entries and otherwise calls the element's Equals(object) override,
        /// which for the settings types forwards to their == operator. Example: [a, b] and [a, b2],
        /// where b2 holds the same values as b, are equal; [a, b] and [b, a] are not.
        /// </summary>
        private static bool ListsAreEqual<T>( IList<T> left, IList<T> right )
            where T : class
        {
            if(ReferenceEquals( left, right ))
            {
                // Both lists are the same object, so they are equal.
                return true;
            }
            // Only one side can be null here, because both null was already caught as
            // reference-equal.
            if(left == null || right == null)
            {
                return false;
            }
            if(left.Count != right.Count)
            {
                return false;
            }

            for(int i = 0; i < left.Count; ++i)
            {
                if(!Equals( left[i], right[i] ))
                {
                    return false;
                }
            }

            return true;
        }
    }
}
