/*
 * Declares a COM dispatch interface that repeats every member of PerpendicularConstraint3D with
 * identical DispIds and marshaling. It then adds NativeObject, typed as PerpendicularConstraint3D,
 * and ContainingOccurrence. Each member is invoked by its DispId through IDispatch, so the ids,
 * not the declaration order, decide which server member runs.
 */
using System;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

using stdole;

namespace Inventor{
	/// <summary>
	/// This Guid is separate from PerpendicularConstraint3D's, so casting a COM object to one
	/// interface says nothing about its support for the other.
	/// </summary>
	[Guid("E2CF70B0-55E2-49E6-81AC-41FD6A6C3DB2")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable )]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch )]
	public interface PerpendicularConstraint3DProxy
	{
		#region Methods

		#endregion
		#region Properties

		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(2130706435)]
			get;
		}

		[DispId(2130706433)]
		object Application
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(2130706433)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(2130706434)]
		Sketch3D Parent
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(2130706434)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[DispId(83941633)]
		void Delete();

		[DispId(2130706452)]
		AttributeSets AttributeSets
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(2130706452)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// Uses the same in-out byte SAFEARRAY contract as PerpendicularConstraint3D: pass an array
		/// by ref and read ReferenceKey afterward; KeyContext defaults to 0.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[DispId(2130706454)]
		void GetReferenceKey([In, Out, MarshalAs(UnmanagedType.SafeArray , SafeArraySubType=VarEnum.VT_UI1)] ref byte[] ReferenceKey, [In]int KeyContext = 0);

		[DispId(83941634)]
		bool Deletable
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(83941634)]
			get;
		}

		[DispId(83965441)]
		object EntityOne
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(83965441)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(83965442)]
		object EntityTwo
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(83965442)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		/// <summary>
		/// Returns a PerpendicularConstraint3D reference, marshaled as an interface pointer, that
		/// is usable without a further cast.
		/// </summary>
		[DispId(67114033)]
		PerpendicularConstraint3D NativeObject
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(67114033)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// Read-only; the result is wrapped as ComponentOccurrence and can be used directly through
		/// that interface.
		/// </summary>
		[DispId(67114035)]
		ComponentOccurrence ContainingOccurrence
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(67114035)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		#endregion
	}
}
