/*
 * Declares a COM dispatch interface, bound by DispId through IDispatch, with the same shared
 * members as PatternConstraint. Parent returns Sketch3D here, and Delete and Deletable use their
 * own DispIds. Two further read-only properties, EntityOne and EntityTwo, return untyped objects.
 */
using System;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Inventor{
	/// <summary>
	/// Instances exist only as COM objects cast to this Guid, and the attributes make every call
	/// late-bound rather than going through a fixed vtable layout.
	/// </summary>
	[Guid("2035E584-09E7-4B18-9698-014DEF44B10E")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable )]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch )]
	public interface PerpendicularConstraint3D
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

		/// <summary>
		/// Delete and Deletable carry ids distinct from PatternConstraint's, so members copied
		/// between these interfaces must keep each id as written here.
		/// </summary>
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

		/// <summary>
		/// Returned as an IDispatch-marshaled object; the declaration fixes no concrete type, so
		/// callers must test or cast the result before use.
		/// </summary>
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

		#endregion
	}
}
