/*
 * Declares the dispatch interface for a collection of single ordinate dimensions. It has the same
 * Type, Application, Count, indexer and enumerator members as the set collection, but its Add
 * places one dimension instead of a set.
 */
using System;
using System.Runtime.InteropServices;
using stdole;
using System.Runtime.CompilerServices;

namespace Inventor
{
	[TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("EEB73D62-BB10-4FDA-84B2-B27521C833A1")]
	[ComImport()]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface OrdinateDimensions
		: System.Collections.IEnumerable
	{
		
	    /// <summary>
	    /// Type, Application and Count reuse the DispIds of the matching members in
	    /// OrdinateDimensionSets. Only the DispId, not the member's order here, decides which
	    /// member the server runs.
	    /// </summary>
	    [DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706435)]
			get;
		}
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
	    /// As in the set collection, DispId 0 makes this indexer the default member.
	    /// </summary>
	    [DispId(0)]
		OrdinateDimension this[[In]int Index]
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0)] [return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(-4), TypeLibFunc(TypeLibFuncFlags.FRestricted)] [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
		/// <summary>
		/// Unlike OrdinateDimensionSets.Add, this takes one GeometryIntent and a text origin
		/// instead of a collection and a placement point, and it returns an OrdinateDimension. The
		/// two trailing optional VARIANT arguments can be omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484545)] [return: MarshalAs(UnmanagedType.Interface)]
		OrdinateDimension Add([In, MarshalAs(UnmanagedType.Interface)] GeometryIntent Intent, [In, MarshalAs(UnmanagedType.Interface)] Point2d TextOrigin, [In]DimensionTypeEnum DimensionType, [In, MarshalAs(UnmanagedType.Struct), Optional]object DimensionStyle, [In, MarshalAs(UnmanagedType.Struct), Optional]object Layer);
	}
}
