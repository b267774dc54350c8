/*
 * Declares a second COM dispatch interface that repeats every member of PatternConstraint under
 * the same DispIds. It adds NativeObject, typed as PatternConstraint, and ContainingOccurrence.
 * Calls go by DispId rather than by slot order, so each id must match the member it targets on the
 * object behind the cast.
 */
using System;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

using stdole;

namespace Inventor{
	/// <summary>
	/// This Guid differs from PatternConstraint's, so an object cast to one interface need not
	/// support the other.
	/// </summary>
	[Guid("C7A68CF1-14FA-11D6-8E01-0010B541CAA8")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable )]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch )]
	public interface PatternConstraintProxy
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
		Sketch Parent
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(2130706434)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[DispId(83907585)]
		void Delete();

		[DispId(2130706452)]
		AttributeSets AttributeSets
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(2130706452)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[DispId(2130706454)]
		void GetReferenceKey([In, Out, MarshalAs(UnmanagedType.SafeArray , SafeArraySubType=VarEnum.VT_UI1)] ref byte[] ReferenceKey, [In]int KeyContext = 0);

		[DispId(83907586)]
		bool Deletable
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(83907586)]
			get;
		}

		/// <summary>
		/// Returns the value typed as PatternConstraint, so the result can be used through that
		/// interface without another cast.
		/// </summary>
		[DispId(67114033)]
		PatternConstraint NativeObject
		{
			[MethodImplAttribute(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(67114033)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// Marshaled as an interface pointer and wrapped as ComponentOccurrence; no setter is
		/// declared, so it is read-only here.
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
