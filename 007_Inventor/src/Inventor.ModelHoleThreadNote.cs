/*
 * Declares the late-bound COM contract for a model note whose content is exchanged as a
 * ModelHoleThreadNoteDefinition, with every call routed through IDispatch by DispId. Its identity,
 * reference key, Delete, display geometry, health and visibility members repeat the DispIds and
 * signatures of ModelFeatureControlFrame, so code using those shared members binds the same way on
 * both. Definition is its only member of its own.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Inventor
{
	#region ModelHoleThreadNote

	/// <summary>
	/// DispatchInterface ModelHoleThreadNote
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("2BAE3F08-F0AE-4B03-A432-E3A3C22408F6")]
	public interface ModelHoleThreadNote
	{
		#region Properties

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

		#endregion
		#region Methods

		/// <summary>
		/// As on the feature control frame, the byte SAFEARRAY is in/out, so the key is read back
		/// from the passed variable, and omitting KeyContext sends 0.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2130706454)]
		void GetReferenceKey([In, Out] [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_UI1)] ref byte[] ReferenceKey, [In] int KeyContext = 0);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020225)]
		void Delete();

		/// <summary>
		/// Callers must supply the three counts and a PolylineLengths variable before the call and
		/// read all four back afterwards. The three out arrays need no initial value, since only
		/// the call fills them.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020226)]
		int GetDisplayGeometry([In, Out] ref int GroupCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)] out int[] PolylinesPerGroup, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BOOL)] out bool[] FilledGroups, [In, Out] ref int PolylineCount, [In, Out] [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)] ref int[] PolylineLengths, [In, Out] ref int VertexCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)] out double[] VertexCoordinates);

		#endregion
		#region Properties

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

		/// <summary>
		/// The setter takes a whole ModelHoleThreadNoteDefinition interface pointer, so a note's
		/// definition is changed by assigning an object, and the getter hands back one the caller
		/// can inspect.
		/// </summary>
		[DispId(84028929)]
		ModelHoleThreadNoteDefinition Definition
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84028929)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84028929)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		#endregion
	}

	#endregion
}
