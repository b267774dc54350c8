/*
 * Declares the dispatch interface for an origin indicator, exposing its attached state,
 * visibility, geometry intent, leader style, layer and a relative X/Y pair. Attached, Application
 * and Type are get-only. The other properties have setters, and each assignment is a separate
 * IDispatch call to the COM object.
 */
using System;
using System.Runtime.InteropServices;
using stdole;
using System.Runtime.CompilerServices;

namespace Inventor
{
	[TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("96E36D73-DFEC-4CF8-9DB3-F97F01A41A23")]
    [ComImport()]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface OriginIndicator
	{
		[DispId(2130706433)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706433)] [return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}
		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2130706435)]
			get;
		}
		/// <summary>
		/// Attached is get-only on this interface, so it can be read but not assigned here.
		/// </summary>
		[DispId(117484289)]
        bool Attached
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484289)]
			get;
		}
		[DispId(117484290)]
		bool Visible
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484290)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484290)] [param: In]
			set;
		}
		/// <summary>
		/// Intent, LeaderStyle and Layer are marshaled as interface pointers in both directions.
		/// Any value assigned must be a COM object of the expected interface.
		/// </summary>
		[DispId(117484291)]
		GeometryIntent Intent
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484291)] [return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484291)] [param: In, MarshalAs(UnmanagedType.Interface)]
			set;
		}
		[DispId(117484292)]
		LeaderStyle LeaderStyle
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484292)] [return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484292)] [param: In, MarshalAs(UnmanagedType.Interface)]
			set;
		}
		[DispId(117484293)]
		Layer Layer
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484293)] [return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484293)] [param: In, MarshalAs(UnmanagedType.Interface)]
			set;
		}
		/// <summary>
		/// RelativeX and RelativeY are independent doubles. Changing both takes two separate
		/// property sets, each its own call through IDispatch.
		/// </summary>
		[DispId(117484294)]
		double RelativeX
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484294)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484294)] [param: In]
			set;
		}
		[DispId(117484295)]
	    double RelativeY
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484295)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(117484295)] [param: In]
			set;
		}
	}
}
