/*
 * Declares managed views of COM interfaces for model leader notes, so .NET code can reach them
 * through the runtime's COM interop layer instead of through managed classes. Each interface is
 * ComImport and dispatch-only: the runtime supplies every body and routes each call through
 * IDispatch by its DispId. A typical path starts with a ModelLeaderNotes collection.
 * CreateDefinition there builds a ModelLeaderNoteDefinition from leader points, formatted text and
 * an annotation plane definition, and Add takes such a definition and returns a ModelLeaderNote. A
 * note exposes its definition for reading and replacing, and a definition can be cloned with Copy.
 * The two IEnumerable interfaces hand back items through a standard marshaler, so foreach works on
 * them.
 */
namespace Inventor
{
    /// <summary>
    /// A read-only collection of ModelLeaderNode items. ComImport means no managed class implements
    /// it, and the GUID is the interface ID the runtime asks for when a COM object is cast to this
    /// type. FHidden keeps it out of type-library browsers. InterfaceIsIDispatch sends every member
    /// through IDispatch.Invoke, so a wrong DispId shows up only at run time, not at compile time.
    /// </summary>
    [System.Runtime.InteropServices.Guid("76A8F762-B6B5-4B18-916C-EC7C17B22618"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImport()]
    public interface ModelLeaderNodesEnumerator : System.Collections.IEnumerable
    {
        /// <summary>
        /// Declared as object and marshaled as IDispatch, unlike the typed Application on the other
        /// three interfaces, so callers must cast the result before using its members.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706433)]
        object Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706433)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Type uses one DispId on all four interfaces here, so it reads the same way whichever
        /// interface a caller holds, and it returns an ObjectTypeEnum member.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706435)]
        Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706435)] get; }
        /// <summary>
        /// Count pairs with the indexer for index-based loops and has no setter. Its DispId matches
        /// ModelLeaderNotes.Count.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706438)]
        int Count { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706438)] get; }
        /// <summary>
        /// DispId 0 is the COM default member, so languages that call an object's default value
        /// reach this indexer. The index travels as a VARIANT (UnmanagedType.Struct), so any
        /// boxable value compiles. The server decides which kinds and ranges it accepts, and an
        /// unaccepted one fails only when the call runs.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        Inventor.ModelLeaderNode this[[System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index] { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(0)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// DispId -4 is the standard new-enumerator slot, and FRestricted hides it from scripting
        /// clients. The custom marshaler wraps the server's IEnumVARIANT in a managed IEnumerator,
        /// which is what lets foreach walk the nodes. The new keyword re-declares
        /// IEnumerable.GetEnumerator so that this slot and its marshaling attribute are the ones
        /// used.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(-4), System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }

    /// <summary>
    /// A single leader note in the model, reached through IDispatch like the others and not
    /// enumerable itself. Its geometry, health, visibility and definition come through the members
    /// below. Its Definition property uses the same ModelLeaderNoteDefinition type that
    /// ModelLeaderNotes.Add takes.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable), System.Runtime.InteropServices.Guid("5194100D-435F-4C85-A922-6BD3E4CC9C36"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface ModelLeaderNote
    {
        /// <summary>
        /// Here Application is typed and marshaled as an interface pointer, so no cast is needed,
        /// unlike the object-typed Application on the nodes enumerator.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706433)]
        Application Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706433)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Returns an AttributeSets interface pointer. The members of that collection are not
        /// declared in this namespace block.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706452)]
        Inventor.AttributeSets AttributeSets { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706452)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Parent is typed as ComponentDefinition here but as ModelAnnotation on
        /// ModelLeaderNoteDefinition, although both use the same DispId. So the managed result type
        /// depends on which interface the caller went through.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706434)]
        Inventor.ComponentDefinition Parent { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706434)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Shares its DispId with Type on the other interfaces and returns an ObjectTypeEnum value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706435)]
        Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706435)] get; }
        /// <summary>
        /// ReferenceKey is in/out and marshaled as a SAFEARRAY of VT_UI1 bytes. The caller passes
        /// an array variable by ref and reads the key back from that same variable after the call.
        /// KeyContext is optional with a default of 0, so a caller that omits it sends 0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706454)]
        void GetReferenceKey([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_UI1)] ref byte[] ReferenceKey, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(0)] int KeyContext);
        /// <summary>
        /// Delete takes no arguments and returns nothing. The managed reference to this note stays
        /// non-null afterwards, because C# does not clear a variable when the COM object behind it
        /// is deleted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84020225)]
        void Delete();
        /// <summary>
        /// Each count passed by ref goes in and comes back possibly changed. The out parameters are
        /// filled from SAFEARRAYs of VT_I4, VT_BOOL and VT_R8 and arrive as new managed int, bool
        /// and double arrays. PolylineLengths is ref, not out, so a caller must assign the variable
        /// before the call, even if only to null. The int result is the call's direct return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84020226)]
        int GetDisplayGeometry([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int GroupCount, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_I4)] out int[] PolylinesPerGroup, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_BOOL)] out bool[] FilledGroups, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int PolylineCount, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_I4), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int[] PolylineLengths, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int VertexCount, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_R8)] out double[] VertexCoordinates);
        /// <summary>
        /// Read-only, returns a HealthStatusEnum value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84020228)]
        Inventor.HealthStatusEnum HealthStatus { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84020228)] get; }
        /// <summary>
        /// The getter and setter share one DispId. IDispatch tells them apart by the property-get
        /// versus property-put invoke flag, not by a separate member ID.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84020229)]
        bool Visible { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84020229)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84020229)] [param: System.Runtime.InteropServices.In] set; }
        /// <summary>
        /// Definition can be read and replaced. The setter marshals the new
        /// ModelLeaderNoteDefinition as an interface pointer, so a definition obtained from Copy or
        /// CreateDefinition can be assigned here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84025089)]
        Inventor.ModelLeaderNoteDefinition Definition { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84025089)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84025089)] [param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] set; }
    }

    /// <summary>
    /// Describes a leader note through its plane, arrowhead, geometry intent, leader, position and
    /// text. Definitions of this type are what ModelLeaderNotes.CreateDefinition returns, what
    /// ModelLeaderNotes.Add consumes, and what a note's Definition property holds.
    /// </summary>
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), System.Runtime.InteropServices.Guid("3614BB38-60E8-42E0-84E1-A0045BFB25D4"), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImport()]
    public interface ModelLeaderNoteDefinition
    {
        /// <summary>
        /// Typed Application marshaled as an interface pointer, matching ModelLeaderNote and
        /// ModelLeaderNotes.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706433)]
        Application Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706433)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// AnnotationPlane is settable and typed AnnotationPlane. CreateDefinition instead takes an
        /// AnnotationPlaneDefinition, a different interface, when the definition is first built.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84026881)]
        Inventor.AnnotationPlane AnnotationPlane { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026881)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026881)] [param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] set; }
        /// <summary>
        /// An enum value, so the setter passes it by value through its In parameter with no
        /// interface marshaling.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84026883)]
        Inventor.ArrowheadTypeEnum ArrowheadType { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026883)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026883)] [param: System.Runtime.InteropServices.In] set; }
        /// <summary>
        /// Read and written as a GeometryIntent interface pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84026885)]
        Inventor.GeometryIntent Intent { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026885)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026885)] [param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] set; }
        /// <summary>
        /// Leader has no setter, so changes to the leader go through the returned ModelLeader
        /// object rather than by assigning a new one.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84026886)]
        Inventor.ModelLeader Leader { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026886)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Same DispId as ModelLeaderNote.Parent but typed ModelAnnotation here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706434)]
        Inventor.ModelAnnotation Parent { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706434)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Position can be both read and assigned, marshaled as a Point interface pointer in each
        /// direction.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84026888)]
        Inventor.Point Position { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026888)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026888)] [param: System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] set; }
        /// <summary>
        /// Text has no setter and returns a ModelAnnotationText interface pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(84026889)]
        Inventor.ModelAnnotationText Text { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026889)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Shares the common Type DispId and returns an ObjectTypeEnum value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706435)]
        Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706435)] get; }
        /// <summary>
        /// Copy takes no arguments and returns another ModelLeaderNoteDefinition interface pointer.
        /// That result has the same type Add and the Definition setter accept.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84026884)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        Inventor.ModelLeaderNoteDefinition Copy();
    }

    /// <summary>
    /// The collection of leader notes. It combines indexed and foreach access with the two calls
    /// that make new notes: CreateDefinition for the description and Add for the note. The
    /// attribute set matches the other interfaces, so every call is late-bound through IDispatch.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("B97AC4F4-708A-431E-90BA-AFDCC6623A84"), System.Runtime.InteropServices.ComImport()]
    public interface ModelLeaderNotes : System.Collections.IEnumerable
    {
        /// <summary>
        /// Typed Application, marshaled as an interface pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706433)]
        Inventor.Application Application { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706433)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Common Type DispId, returning an ObjectTypeEnum value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706435)]
        Inventor.ObjectTypeEnum Type { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706435)] get; }
        /// <summary>
        /// DispId 0 makes this the default member. The index goes across as a VARIANT, so what
        /// kinds of index work is decided by the server at run time, and the result is marshaled as
        /// a ModelLeaderNote interface pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        Inventor.ModelLeaderNote this[[System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index] { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(0)] [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] get; }
        /// <summary>
        /// Shares its DispId with the enumerator's Count and has no setter.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2130706438)]
        int Count { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(2130706438)] get; }
        /// <summary>
        /// The standard new-enumerator slot, wrapped by the same custom marshaler as the nodes
        /// enumerator, so foreach yields the notes as managed objects.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted), System.Runtime.InteropServices.DispId(-4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// Add takes a ModelLeaderNoteDefinition marshaled as an interface pointer and returns a
        /// ModelLeaderNote interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84025345)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        Inventor.ModelLeaderNote Add([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Inventor.ModelLeaderNoteDefinition Definition);
        /// <summary>
        /// LeaderPoints and AnnotationPlaneDefinition go across as interface pointers, and
        /// FormattedText as a BSTR, which the marshaler allocates as a copy for the call. The
        /// return is a ModelLeaderNoteDefinition, the same type Add takes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(84025346)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        Inventor.ModelLeaderNoteDefinition CreateDefinition([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Inventor.ObjectCollection LeaderPoints, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FormattedText, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Inventor.AnnotationPlaneDefinition AnnotationPlaneDefinition);
    }
}
