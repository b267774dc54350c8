/*
 * Declares three COM dispatch interfaces: two let managed code read coil extents, and one lets it
 * read and write the geometry of a planar move. None has a managed body. Each accessor is bound by
 * the runtime and forwarded to the COM object by its dispatch ID, so the GUIDs and DispId values
 * must agree with what the server publishes. All three interfaces expose Type, Application and
 * Parent under the same three dispatch IDs. Parent links each object back to its owner: a
 * PartFeature for the coil extents and a MoveFaceDefinition for the planar move.
 */
namespace Inventor
{
	#region Interface definitions
	
	/// <summary>
	/// The GUID is the interface ID that a cast from a COM object is checked against.
	/// InterfaceIsIDispatch means each call goes through IDispatch by its DispId rather than by
	/// vtable slot, so reordering members here changes nothing, but editing a DispId does.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute, global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable), global::System.Runtime.InteropServices.GuidAttribute("7F1F13A7-39BD-4720-AB79-E17BC3922427"), global::System.Runtime.InteropServices.InterfaceTypeAttribute(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	public interface PitchAndHeightCoilExtent
	{
		/// <summary>
		/// PreserveSig with InternalCall leaves the accessor to the runtime. The getter carries the
		/// same DispId as the property it belongs to.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706435)]
		global::Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706435)] get; }
		/// <summary>
		/// Marshalled as IDispatch into a plain object, so callers must cast it to the interface
		/// they expect. A wrong cast shows up at run time, not at compile time.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706433)]
		object Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706433)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] get; }
		/// <summary>
		/// The owning feature, marshalled as an interface pointer and wrapped as PartFeature. The
		/// same member on PlanarMoveDefinition returns a MoveFaceDefinition instead.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706434)]
		global::Inventor.PartFeature Parent { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706434)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		/// <summary>
		/// Pitch, Height and TaperAngle have getters only, so a caller cannot replace the Parameter
		/// reference itself through this interface. Their DispIds run consecutively from 83931905.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(83931905)]
		global::Inventor.Parameter Pitch { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(83931905)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		/// <summary>
		/// Height is the second member of this consecutive block. Its place is taken by Revolution
		/// on the other coil extent, under a different number.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(83931906)]
		global::Inventor.Parameter Height { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(83931906)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		/// <summary>
		/// The matching TaperAngle on PitchAndRevolutionCoilExtent uses a different dispatch ID.
		/// Copying numbers from one interface into the other would send calls to a different member
		/// or fail at run time.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(83931907)]
		global::Inventor.Parameter TaperAngle { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(83931907)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }

	}

	/// <summary>
	/// Same shape as PitchAndHeightCoilExtent, but with Revolution in place of Height and its own
	/// GUID. A COM object that answers a cast to one of these interfaces need not answer a cast to
	/// the other.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute, global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable), global::System.Runtime.InteropServices.GuidAttribute("83B2573C-3DBB-44C1-B88D-2D12EF0A9EE2"), global::System.Runtime.InteropServices.InterfaceTypeAttribute(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	public interface PitchAndRevolutionCoilExtent
	{
		/// <summary>
		/// Type, Application and Parent keep the shared dispatch IDs used by the other two
		/// interfaces, so code reading only these three behaves alike on each.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706435)]
		global::Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706435)] get; }
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706433)]
		object Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706433)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] get; }
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706434)]
		global::Inventor.PartFeature Parent { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706434)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		/// <summary>
		/// Pitch, Revolution and TaperAngle use the consecutive block from 83931393. Pitch and
		/// TaperAngle share names with the other extent but not dispatch IDs.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(83931393)]
		global::Inventor.Parameter Pitch { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(83931393)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		/// <summary>
		/// Returned as an interface pointer wrapped as Parameter. There is no setter, so this
		/// member is read-only from managed code.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(83931394)]
		global::Inventor.Parameter Revolution { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(83931394)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		[global::System.Runtime.InteropServices.DispIdAttribute(83931395)]
		global::Inventor.Parameter TaperAngle { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(83931395)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }

	}

	/// <summary>
	/// Unlike the coil extents, three members here are read-write. Each setter marks its value In,
	/// so the value is passed to the COM object and nothing is copied back.
	/// </summary>
	[global::System.Runtime.InteropServices.ComImportAttribute, global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable), global::System.Runtime.InteropServices.GuidAttribute("501F1ACA-00D4-47CF-A0D1-1F4D1BB1A633"), global::System.Runtime.InteropServices.InterfaceTypeAttribute(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	public interface PlanarMoveDefinition
	{
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706435)]
		global::Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706435)] get; }
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706433)]
		object Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706433)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] get; }
		/// <summary>
		/// Parent here is the MoveFaceDefinition that owns this definition, not a PartFeature as on
		/// the coil extents.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2130706434)]
		global::Inventor.MoveFaceDefinition Parent { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(2130706434)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
		/// <summary>
		/// Typed as object and marshalled as IDispatch in both directions, so the compiler accepts
		/// any value. Whether the COM object accepts it is only known when the setter runs.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(84012289)]
		object Plane {
			// The getter returns whatever the COM object currently holds, wrapped as an
			// IDispatch-based object that callers must cast.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(84012289)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] get;
			// The getter and setter share DispId 84012289. IDispatch tells them apart by
			// property-get versus property-put, so the shared number is expected.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(84012289)][param: global::System.Runtime.InteropServices.InAttribute, global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] set;
		}

		/// <summary>
		/// PointOne uses the same get and set marshalling as Plane, with the next dispatch ID in
		/// the block.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(84012290)]
		object PointOne {
			// Read back as IDispatch into object, so the caller casts it as with Plane.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(84012290)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] get;
			// Passed In as IDispatch. The caller's reference goes to the COM object and nothing is
			// returned through the parameter.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(84012290)][param: global::System.Runtime.InteropServices.InAttribute, global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] set;
		}

		/// <summary>
		/// PointTwo completes the consecutive block 84012289 to 84012291 shared by the three
		/// geometry members. Its accessors follow the same rules as PointOne.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(84012291)]
		object PointTwo {
			// Read back as an untyped IDispatch reference that callers must cast.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(84012291)][return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] get;
			// Set with an In IDispatch value, exactly as for Plane and PointOne.
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][global::System.Runtime.InteropServices.DispIdAttribute(84012291)][param: global::System.Runtime.InteropServices.InAttribute, global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] set;
		}

	}
	#endregion
}
