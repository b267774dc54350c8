/*
 * Declares a late-bound COM dispatch interface through which .NET code reads and changes a model
 * dimension object that lives in the host application. Each member is reached by its DispId over
 * IDispatch, so the DispId values must match what the COM object expects. Properties give the
 * owning application, attribute sets, parent component definition, type, health, visibility,
 * definition and model value. Methods delete the object, fill a reference key, or return its
 * display geometry as flat arrays.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Inventor
{
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("C66A1C65-43C3-4F1C-A22C-089F3F03349A")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface ModelDimension
	{
		/// <summary>
		/// The object-valued getters here and for AttributeSets, Parent and Definition return COM
		/// interface pointers marshalled as the declared interface types.
		/// </summary>
		[DispId(2130706433)]
		Application Application
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706433)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[DispId(2130706452)]
		AttributeSets AttributeSets
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706452)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[DispId(2130706434)]
		ComponentDefinition Parent
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706434)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706435)]
			get;
		}

		/// <summary>
		/// ReferenceKey is a byte SAFEARRAY passed in both directions, so the caller supplies an
		/// array the call can replace; KeyContext is 0 when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2130706454)]
		void GetReferenceKey([In][Out][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_UI1)] ref byte[] ReferenceKey, [In][Optional][DefaultParameterValue(0)] int KeyContext);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020225)]
		void Delete();

		/// <summary>
		/// The three counts and PolylineLengths go both ways by reference, while PolylinesPerGroup,
		/// FilledGroups and VertexCoordinates only come back, as SAFEARRAYs of 32-bit ints,
		/// booleans and doubles.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020226)]
		int GetDisplayGeometry([In][Out] ref int GroupCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)] out int[] PolylinesPerGroup, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BOOL)] out bool[] FilledGroups, [In][Out] ref int PolylineCount, [In][Out][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)] ref int[]
			PolylineLengths, [In][Out] ref int VertexCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out double[] VertexCoordinates);

		[DispId(84020228)]
		HealthStatusEnum HealthStatus
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020228)]
			get;
		}

		[DispId(84020229)]
		bool Visible
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020229)]
			get;

			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020229)]
			[param: In]
			set;
		}

		[DispId(84020737)]
		ModelDimensionDefinition Definition
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020737)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;

			// The assigned value is marshalled as a COM interface pointer.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020737)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// Read-only; no setter is declared.
		/// </summary>
		[DispId(84020738)]
		double ModelValue
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020738)]
			get;
		}
	}
}
