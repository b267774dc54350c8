/*
 * Describes one column by name, header text and an optional width, with value equality in the ==
 * operator that != and both Equals overloads reuse. The hash uses only Name and is 0 when it is
 * null or empty, so columns that differ only in header or width share a hash but compare unequal.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class RwoColumn
    {
        public string Name {get; private set;}

		public string Header {get; private set;}

		public ushort? Width {get; private set;}

        public RwoColumn()
        {
            Name = null;
			Header = null;
			Width = null;
        }

        public RwoColumn( string name, string header, ushort? width)
        {
            Name = name;
            Header = header;
            Width = width;
        }

        /// <summary>
        /// With a null source every value stays null, including the width.
        /// </summary>
        public RwoColumn( RwoColumn source )
            :this()
        {
            if(source != null)
            {
                Name = source.Name;
				Header = source.Header;
				Width = source.Width;
			}
        }

        /// <summary>
        /// Name and Header compare ordinally; Width uses lifted ushort? equality, so a width of 0
        /// differs from an unset width.
        /// </summary>
        public static bool operator==( RwoColumn left, RwoColumn right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.Name, right.Name ) == 0) &&
                    (String.CompareOrdinal( left.Header, right.Header ) == 0) &&
                    (left.Width == right.Width)

                );
        }

        public static bool operator !=( RwoColumn left, RwoColumn right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            RwoColumn subj = obj as RwoColumn;
            return subj != null &&
                   Equals( subj );
        }

        public virtual bool Equals( RwoColumn subj )
        {
            return this == subj;
        }

        public override int GetHashCode()
        {
            return
                !(String.IsNullOrEmpty( Name )) ? Name.GetHashCode() : 0;
        }
    }
}
