/*
 * Declares a COM interface whose member calls the runtime forwards through IDispatch to an
 * external object, choosing each target by the member's DispId. Callers read its properties, call
 * Delete, or fetch a byte key with GetReferenceKey.
 */
using System;
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Inventor{
	/// <summary>
	/// ComImport gives no managed implementation, so instances come only from COM objects cast to
	/// this type. The cast fails unless the object supports this Guid.
	/// </summary>
	[Guid("C173A073-012F-11D5-8DEA-0010B541CAA8")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDispatchable )]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch )]
	public interface PatternConstraint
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

		/// <summary>
		/// Marshaled as IDispatch, so it arrives as a bare object that needs a cast or late binding
		/// before use.
		/// </summary>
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

		/// <summary>
		/// ReferenceKey travels both ways as a byte SAFEARRAY, so read it after the call; omitting
		/// KeyContext sends 0.
		/// </summary>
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

		#endregion
	}
}
