/*
 * Declares the late-bound COM dispatch interface for a collection of ordinate dimension sets.
 * Callers can read Count, fetch a set by index, walk the sets with foreach, or create a new set
 * with Add. Every call goes through IDispatch using the DispId in its attribute, not the member's
 * position. Each DispId must therefore match the server's type library.
 */
using System;
using System.Runtime.InteropServices;
using stdole;
using System.Runtime.CompilerServices;

namespace Inventor
{
	[TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("ACC86380-BE3B-48F1-A3D0-91E6ED2E2A82")]
	[ComImport()]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface OrdinateDimensionSets
		: System.Collections.IEnumerable
	{		
		[DispId(2130706433)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706433)] [return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}
		
        [DispId(2130706438)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706438)]
			get;
		}
        /// <summary>
        /// DispId 0 makes the indexer the default member, so a late-bound caller that invokes the
        /// object with an index reaches this getter.
        /// </summary>
        [DispId(0)]
		OrdinateDimensionSet this[[In]int Index]
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0)] [return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706435)]
			get;
		}
		/// <summary>
		/// DispId -4 is the standard new-enumerator slot. The custom marshaler wraps the returned
		/// IEnumVARIANT as an IEnumerator, which is what lets foreach work. The new keyword hides
		/// the IEnumerable version inherited above.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(-4), TypeLibFunc(TypeLibFuncFlags.FRestricted)] [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// Add takes a collection of geometry intents plus one placement point. DimensionStyle and
        /// Layer travel as VARIANTs and may be left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117489153)] [return: MarshalAs(UnmanagedType.Interface)]
		OrdinateDimensionSet Add([In, MarshalAs(UnmanagedType.Interface)] ObjectCollection GeometryIntents, [In, MarshalAs(UnmanagedType.Interface)] Point2d PlacementPoint, [In]DimensionTypeEnum DimensionType, [In, MarshalAs(UnmanagedType.Struct), Optional]object DimensionStyle, [In, MarshalAs(UnmanagedType.Struct), Optional]object Layer);
	}
}
