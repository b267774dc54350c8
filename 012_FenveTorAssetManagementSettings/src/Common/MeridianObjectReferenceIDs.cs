/*
 * Typed wrappers for Meridian object identifiers held as strings. The base class stores the text
 * and a Readable flag and converts to and from string explicitly. It compares ids
 * case-insensitively on their text alone, so ids of different subclasses with the same text are
 * equal. Each subclass adds only constructors and its own conversion from string. The Display
 * variants always set Readable to true; the others take the flag from a source id or default to
 * false.
 */
using System;

namespace FenveTor.AssetManagement.Settings.Common
{
    public class MeridianObjectId
    {
        /// <summary>
        /// Public and writable, but no constructor leaves it null, since a null source becomes an
        /// empty string.
        /// </summary>
        public String value;

        /// <summary>
        /// Set only by constructors; equality, hashing and conversion never read it.
        /// </summary>
        public bool Readable { get; private set; }

        public MeridianObjectId( string source, bool readable )
        {
            value = ( source != null ? source : string.Empty );
            Readable = readable;
        }

        public MeridianObjectId() : this( string.Empty, false ) { }
        public MeridianObjectId( bool readable ) : this( string.Empty, readable ) { }
        public MeridianObjectId( string source ) : this( source, false ) { }
        /// <summary>
        /// Copies both text and flag. A null source throws a NullReferenceException, because its
        /// fields are read.
        /// </summary>
        public MeridianObjectId( MeridianObjectId source ) : this( source.value, source.Readable ) { }
        public MeridianObjectId( MeridianObjectId source, bool readable ) : this( source.value, readable ) { }

        public override string ToString()
        {
            return value;
        }

        public static explicit operator string( MeridianObjectId source )
        {
            // A null id converts to a null string, which is what lets IsNullOrEmpty accept null
            // ids.
            return ( source != null ? source.value : null );
        }
        public static explicit operator MeridianObjectId( string source )
        {
            // A null string gives an id with empty text rather than a null id; the subclass
            // conversions below return null instead.
            return new MeridianObjectId( source );
        }

        public override int GetHashCode()
        {
            return StringComparer.InvariantCultureIgnoreCase.GetHashCode( value );
        }
        /// <summary>
        /// Two nulls are equal through ReferenceEquals, and a single null is unequal. Otherwise the
        /// texts are compared ignoring case, first with the invariant culture and then with the
        /// current one. For example, a MeridianPropertyId "ABC" equals a MeridianDocumentTypeId
        /// "abc".
        /// </summary>
        public static bool operator ==( MeridianObjectId left, MeridianObjectId right )
        {
            if ( object.ReferenceEquals( left, right ) )
                return true;
            if ( (object)left == null || (object)right == null )
                return false;
            return string.Compare( left.value, right.value, StringComparison.InvariantCultureIgnoreCase ) == 0 ||
                   string.Compare( left.value, right.value, StringComparison.CurrentCultureIgnoreCase ) == 0;
        }
        public static bool operator !=( MeridianObjectId left, MeridianObjectId right )
        {
            return !( left == right );
        }
        public override bool Equals( object obj )
        {
            MeridianObjectId id = obj as MeridianObjectId;
            // Here id != null uses the overloaded operator, whose object casts avoid recursion.
            return ( id != null && Equals( id ) );
        }
        public virtual bool Equals( MeridianObjectId id )
        {
            return id != null &&
                ( string.Compare( value, id.value, StringComparison.InvariantCultureIgnoreCase ) == 0 || string.Compare( value, id.value, StringComparison.CurrentCultureIgnoreCase ) == 0 );
        }

        /// <summary>
        /// True for a null id and for one whose text is empty, so a default-constructed id counts
        /// as empty.
        /// </summary>
        public static bool IsNullOrEmpty( MeridianObjectId id )
        {
            return string.IsNullOrEmpty( (string)id );
        }
    }

    /// <summary>
    /// For non-display id types, copy constructors keep the source's Readable flag, so new
    /// MeridianPropertyId(displayId) is still Readable. Default construction gives false.
    /// </summary>
    public class MeridianPropertyId : MeridianObjectId
    {
        public MeridianPropertyId() : base() { }
        public MeridianPropertyId( MeridianPropertyId source ) : base( source ) { }
        public MeridianPropertyId( MeridianObjectId source ) : base( source ) { }

        public static explicit operator MeridianPropertyId( string source )
        {
            // Goes through the base string conversion, so the result is not Readable; a null
            // string yields a null id.
            return ( source != null ? new MeridianPropertyId( (MeridianObjectId)source ) : null );
        }
    }

    /// <summary>
    /// Display id types set Readable to true in every constructor, whatever the source's flag, and
    /// their string conversion does the same.
    /// </summary>
    public class MeridianPropertyDisplayId : MeridianObjectId
    {
        public MeridianPropertyDisplayId() : base( true ) { }
        public MeridianPropertyDisplayId( MeridianPropertyId source ) : base( source, true ) { }
        public MeridianPropertyDisplayId( MeridianObjectId source ) : base( source, true ) { }

        public static explicit operator MeridianPropertyDisplayId( string source )
        {
            return ( source != null ? new MeridianPropertyDisplayId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianStoredPropertyCollectionId : MeridianObjectId
    {
        public MeridianStoredPropertyCollectionId() : base() { }
        public MeridianStoredPropertyCollectionId( MeridianPropertyId source ) : base( source ) { }
        public MeridianStoredPropertyCollectionId( MeridianObjectId source ) : base( source ) { }

        public static explicit operator MeridianStoredPropertyCollectionId( string source )
        {
            return ( source != null ? new MeridianStoredPropertyCollectionId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianDocumentTypeId : MeridianObjectId
    {
        public MeridianDocumentTypeId() : base() { }
        public MeridianDocumentTypeId( MeridianDocumentTypeId source ) : base( source ) { }
        public MeridianDocumentTypeId( MeridianObjectId source ) : base( source ) { }

        public static explicit operator MeridianDocumentTypeId( string source )
        {
            return ( source != null ? new MeridianDocumentTypeId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianDocumentTypeDisplayId : MeridianObjectId
    {
        public MeridianDocumentTypeDisplayId() : base( true ) { }
        public MeridianDocumentTypeDisplayId( MeridianPropertyId source ) : base( source, true ) { }
        public MeridianDocumentTypeDisplayId( MeridianObjectId source ) : base( source, true ) { }

        public static explicit operator MeridianDocumentTypeDisplayId( string source )
        {
            return ( source != null ? new MeridianDocumentTypeDisplayId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianReferenceTypeId : MeridianObjectId
    {
        public MeridianReferenceTypeId() : base() { }
        public MeridianReferenceTypeId( MeridianReferenceTypeId source ) : base( source ) { }
        public MeridianReferenceTypeId( MeridianObjectId source ) : base( source ) { }

        public static explicit operator MeridianReferenceTypeId( string source )
        {
            return ( source != null ? new MeridianReferenceTypeId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianReferenceTypeDisplayId : MeridianObjectId
    {
        public MeridianReferenceTypeDisplayId() : base( true ) { }
        public MeridianReferenceTypeDisplayId( MeridianPropertyId source ) : base( source, true ) { }
        public MeridianReferenceTypeDisplayId( MeridianObjectId source ) : base( source, true ) { }

        public static explicit operator MeridianReferenceTypeDisplayId( string source )
        {
            return ( source != null ? new MeridianReferenceTypeDisplayId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianNavigationViewId : MeridianObjectId
    {
        public MeridianNavigationViewId() : base() { }
        public MeridianNavigationViewId( MeridianNavigationViewId source ) : base( source ) { }
        public MeridianNavigationViewId( MeridianObjectId source ) : base( source ) { }

        public static explicit operator MeridianNavigationViewId( string source )
        {
            return ( source != null ? new MeridianNavigationViewId( (MeridianObjectId)source ) : null );
        }
    }

    public class MeridianNavigationViewDisplayId : MeridianObjectId
    {
        public MeridianNavigationViewDisplayId() : base( true ) { }
        public MeridianNavigationViewDisplayId( MeridianPropertyId source ) : base( source, true ) { }
        public MeridianNavigationViewDisplayId( MeridianObjectId source ) : base( source, true ) { }

        public static explicit operator MeridianNavigationViewDisplayId( string source )
        {
            return ( source != null ? new MeridianNavigationViewDisplayId( (MeridianObjectId)source ) : null );
        }
    }
}
