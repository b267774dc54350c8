/*
 * Declares the late-bound COM contract for an annotation object owned by the host application. It
 * holds no logic: the runtime routes every call through IDispatch to the member's DispId and
 * converts the arguments as each MarshalAs states. The first members (identity, reference key,
 * Delete, display geometry, health and visibility) use the same DispIds as ModelHoleThreadNote, so
 * both interfaces bind those members alike. The remaining members place and shape the annotation:
 * a 2-D position, rows, style, layer, a read-only leader, rotation, an all-around flag and two
 * text fields. Returned objects are further COM interfaces held through runtime-callable wrappers.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Inventor
{
	#region ModelFeatureControlFrame

	/// <summary>
	/// DispatchInterface ModelFeatureControlFrame
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("F2948971-943D-4CBB-88B0-20E0B48B8573")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface ModelFeatureControlFrame
	{
		#region Properties

		[DispId(2130706433)]
		Application Application
		{
			// The result arrives as a typed interface pointer, whereas the collection interface
			// returns Application as a plain IDispatch object.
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
		/// The key crosses as a SAFEARRAY of unsigned bytes in both directions, so the callee may
		/// replace the array and the caller must read the key from the same variable after the
		/// call; when KeyContext is omitted, the compiler inserts 0 at the call site.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2130706454)]
		void GetReferenceKey([In, Out] [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_UI1)] ref byte[] ReferenceKey, [In] int KeyContext = 0);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020225)]
		void Delete();

		/// <summary>
		/// GroupCount, PolylineCount and VertexCount go in and come back by reference.
		/// PolylineLengths is an in/out SAFEARRAY of 32-bit integers that the caller supplies.
		/// PolylinesPerGroup, FilledGroups and VertexCoordinates are produced by the call alone, as
		/// out SAFEARRAYs of integers, booleans and doubles. The int return value is separate from
		/// all of these.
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

		/// <summary>
		/// Getter and setter share one DispId, so reading is a property-get and assigning is a
		/// property-put on the same member.
		/// </summary>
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

		[DispId(84024065)]
		Point2d Position
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024065)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024065)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// The type matches what ModelFeatureControlFrames.CreateFeatureControlFrameRows returns,
		/// so rows built there can be assigned here.
		/// </summary>
		[DispId(84024066)]
		FeatureControlFrameRows FeatureControlFrameRows
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024066)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024066)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		[DispId(84024067)]
		FeatureControlFrameStyle Style
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024067)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024067)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		[DispId(84024068)]
		Layer Layer
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024068)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024068)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// There is no setter, so through this interface the leader can only be read, never
		/// replaced.
		/// </summary>
		[DispId(84024069)]
		Leader Leader
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024069)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[DispId(84024070)]
		double Rotation
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024070)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024070)]
			[param: In]
			set;
		}

		[DispId(84024071)]
		bool AllAroundSymbol
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024071)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024071)]
			[param: In]
			set;
		}

		/// <summary>
		/// Marshaled as a BSTR in both directions; assigning null sends a null BSTR rather than an
		/// empty string.
		/// </summary>
		[DispId(84024072)]
		string DatumIdentifier
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024072)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024072)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(84024073)]
		string Notes
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024073)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84024073)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		#endregion
	}

	#endregion
}
