/*
 * Declares a dispatch interface over ordinate dimensions that offers Type, Count, an indexer and
 * foreach enumeration. It has no Application property and no Add, so callers can walk or index the
 * items but cannot create new ones through it.
 */
using System;
using System.Runtime.InteropServices;
using stdole;
using System.Runtime.CompilerServices;

namespace Inventor
{
	[TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("A3788117-9A81-4D70-A8C8-C3FF3895E3D2")]
    [ComImport()]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface OrdinateDimensionsEnumerator
		: System.Collections.IEnumerable
	{		
		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706435)]
			get;
		}
		[DispId(2130706438)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706438)]
			get;
		}
		[DispId(0)]
		OrdinateDimension this[[In]int Index]
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0)] [return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
		/// <summary>
		/// As in the other collections, the marshaler turns the DispId -4 enumerator into an
		/// IEnumerator. Without this member, foreach over the interface would have nothing to call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(-4), TypeLibFunc(TypeLibFuncFlags.FRestricted)] [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();
	}
}
