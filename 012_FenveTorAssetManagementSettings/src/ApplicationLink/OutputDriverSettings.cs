/*
 * Holds the file extensions, program id and options of one output driver as three strings. They
 * are compared ordinally in the == operator, to which != and both Equals overloads delegate. The
 * hash uses only FileExtensions and returns 0 when it is null or empty. Drivers with the same
 * extensions but a different program or options therefore share a hash while comparing unequal.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class OutputDriverSettings
    {
        public string FileExtensions {get; private set;}

		public string ProgramId {get; private set;}

		public string Options {get; private set;}

        public OutputDriverSettings()
        {
            FileExtensions = null;
			ProgramId = null;
			Options = null;
        }

        public OutputDriverSettings( string fileExtensions, string programID, string options)
        {
            FileExtensions = fileExtensions;
            ProgramId = programID;
            Options = options;
        }

        /// <summary>
        /// Does not chain to the parameterless constructor, but the result is the same: with a null
        /// source all three auto-properties keep their default of null.
        /// </summary>
        public OutputDriverSettings( OutputDriverSettings source )
        {
            if(source != null)
            {
                FileExtensions = source.FileExtensions;
				ProgramId = source.ProgramId;
				Options = source.Options;
			}
        }

        /// <summary>
        /// Apart from the same-reference and both-null cases, all three strings must match
        /// ordinally, so extension lists written in a different order or case compare unequal.
        /// </summary>
        public static bool operator==( OutputDriverSettings left, OutputDriverSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.FileExtensions, right.FileExtensions ) == 0) &&
                    (String.CompareOrdinal( left.ProgramId, right.ProgramId ) == 0) &&
                    (String.CompareOrdinal( left.Options, right.Options ) == 0)

                );
        }

        public static bool operator !=( OutputDriverSettings left, OutputDriverSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            OutputDriverSettings driver = obj as OutputDriverSettings;
            return driver != null &&
                   Equals( driver );
        }

        public virtual bool Equals( OutputDriverSettings driver )
        {
            return this == driver;
        }

        public override int GetHashCode()
        {
            return
                !(String.IsNullOrEmpty( FileExtensions )) ? FileExtensions.GetHashCode() : 0;
        }
    }
}
