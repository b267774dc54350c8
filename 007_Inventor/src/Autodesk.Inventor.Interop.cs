/*
 * Declares COM interop types that give managed code access to the host application's object model.
 * They cover a collection of mid-surface thickness objects, midpoint constraints for 2D sketches,
 * 3D sketches and assembly proxies, and mini-toolbar button, check box and toolbar classes with
 * their click sink interfaces and handler delegates. Every interface declared here is marked
 * ComImport and InterfaceIsIDispatch, so the runtime supplies each member body and sends each call
 * through IDispatch by its DispId. The DispId values, not the names or the declaration order, must
 * match the server. No managed state is kept, and each property read goes to the live COM object.
 */
#pragma warning disable 1591

namespace Inventor
{
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>Dispinterface MidSurfaceThicknesses</summary>
    [System.Runtime.InteropServices.GuidAttribute("6E9FA739-9CD7-49D3-85B9-72F260BFBF52")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MidSurfaceThicknesses : System.Collections.IEnumerable
    {
        /// <summary>Property Type</summary>
        [DispId(2130706435)]
        ObjectTypeEnum Type
        {
            // The getter has no managed body: InternalCall hands it to the runtime, which reads
            // the value from the COM object by the DispId shown. The same DispId for Type appears
            // on every interface in this namespace that has it, so a caller holding an untyped
            // object can read Type to learn which interface to cast to.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706435)]
            get;
        }
        
        /// <summary>Property Application</summary>
        [DispId(2130706433)]
        object Application
        {
            // The value arrives as a raw IDispatch and is typed only as object. Callers must cast
            // it to a concrete interface or use late binding before they can reach any of its
            // members.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706433)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>Property Item (indexed)</summary>
        [DispId(0)]
        MidSurfaceThickness this[[System.Runtime.InteropServices.In()] int Index]
        {
            // DispId 0 is the standard COM default-member id, so this indexer is the collection's
            // default Item. Index is marked In only, so the server cannot change it, and the valid
            // range is decided by the server rather than checked here.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(0)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>Property Count</summary>
        [DispId(2130706438)]
        int Count
        {
            // Count is read from the server on every access. Because the interface extends
            // IEnumerable, foreach calls the GetEnumerator below, whose DispId -4 is the standard
            // new-enum id. The EnumeratorToEnumVariantMarshaler turns the IEnumVARIANT returned by
            // the server into a .NET IEnumerator. The FRestricted flag hides that method from
            // scripting clients but not from managed callers.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706438)]
            get;
        }
        
        /// <summary>DISPID Function GetEnumerator</summary>
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>Object MidpointConstraint</summary>
    [System.Runtime.InteropServices.GuidAttribute("8006A088-ECC4-11D4-8DE9-0010B541CAA8")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MidpointConstraint
    {
        /// <summary>Property Type</summary>
        [DispId(2130706435)]
        ObjectTypeEnum Type
        {
            // The constraint uses its own GUID, and casting a COM object to this interface asks
            // the object for that GUID. An object that does not implement it, such as the 3D or
            // proxy variant below, throws InvalidCastException rather than binding.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706435)]
            get;
        }
        
        /// <summary>Property Application</summary>
        [DispId(2130706433)]
        object Application
        {
            // This getter returns the same top-level object as the Application property on the
            // other interfaces, again untyped as IDispatch.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706433)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>Property Parent</summary>
        [DispId(2130706434)]
        Sketch Parent
        {
            // Parent is a 2D Sketch, marshalled as an interface pointer, so the caller receives a
            // wrapper typed as Sketch and can use it without a further cast.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706434)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>DISPID Function Delete</summary>
        [DispId(83907585)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
        
        /// <summary>Property AttributeSets</summary>
        [DispId(2130706452)]
        AttributeSets AttributeSets
        {
            // Delete above uses a member DispId specific to 2D sketch constraints; the proxy
            // interface reuses it, while the 3D interface uses a different one. The
            // GetReferenceKey method that follows passes ReferenceKey both in and out as a
            // SAFEARRAY of unsigned bytes. Because the parameter is by ref, the server may replace
            // the caller's array with a new one. KeyContext defaults to 0 when omitted.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706452)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>DISPID Function GetReferenceKey</summary>
        [DispId(2130706454)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetReferenceKey([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_UI1)] ref byte[] ReferenceKey, [System.Runtime.InteropServices.In()] int KeyContext = 0);
        
        /// <summary>Property Deletable</summary>
        [DispId(83907586)]
        bool Deletable
        {
            // The COM boolean crosses IDispatch as a VARIANT_BOOL and the marshaller converts it
            // to bool. Deletable is a separate call from Delete, and nothing in this interface
            // makes Delete check it first.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83907586)]
            get;
        }
        
        /// <summary>Property Point</summary>
        [DispId(83902721)]
        SketchPoint Point
        {
            // Point and Line are the two sketch entities that this constraint ties together. Each
            // getter returns a live interface to an entity inside the same Parent sketch.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83902721)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>Property Line</summary>
        [DispId(83902722)]
        SketchLine Line
        {
            // In the 2D interface Line's DispId directly follows Point's; the 3D interface gives
            // its pair different values and the reverse order.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83902722)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
    }
    
    /// <summary>Object MidpointConstraint3D</summary>
    [System.Runtime.InteropServices.GuidAttribute("4FAB4F91-4998-4B1C-9717-8CDF1BD7377E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MidpointConstraint3D
    {
        /// <summary>Property Type</summary>
        [DispId(2130706435)]
        ObjectTypeEnum Type
        {
            // The 3D constraint repeats the shared Type, Application, AttributeSets and
            // GetReferenceKey DispIds of the 2D one. Its Delete, Deletable, Line and Point ids
            // differ, so neither declaration can be copied onto the other.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706435)]
            get;
        }
        
        /// <summary>Property Application</summary>
        [DispId(2130706433)]
        object Application
        {
            // The Application getter is identical to the one on the 2D constraint and returns the
            // same untyped IDispatch object.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706433)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>Property Parent</summary>
        [DispId(2130706434)]
        Sketch3D Parent
        {
            // Parent is a Sketch3D here rather than a Sketch, which is the main way the caller can
            // tell that it is working in a 3D sketch.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706434)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>DISPID Function Delete</summary>
        [DispId(83941633)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
        
        /// <summary>Property AttributeSets</summary>
        [DispId(2130706452)]
        AttributeSets AttributeSets
        {
            // AttributeSets is read through the shared DispId. The Delete above and the Deletable
            // below use ids from the 3D range rather than the 2D ones.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706452)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>DISPID Function GetReferenceKey</summary>
        [DispId(2130706454)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetReferenceKey([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_UI1)] ref byte[] ReferenceKey, [System.Runtime.InteropServices.In()] int KeyContext = 0);
        
        /// <summary>Property Deletable</summary>
        [DispId(83941634)]
        bool Deletable
        {
            // Deletable crosses IDispatch as a VARIANT_BOOL converted to bool, as on the 2D
            // interface. Its DispId must match the 3D server entry, not the 2D one.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83941634)]
            get;
        }
        
        /// <summary>Property Line</summary>
        [DispId(84000001)]
        SketchLine3D Line
        {
            // Line is declared before Point here, whereas the 2D interface declares Point first.
            // Calls go by DispId through IDispatch, so this order has no effect on behaviour.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(84000001)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>Property Point</summary>
        [DispId(84000002)]
        SketchPoint3D Point
        {
            // The 3D point entity is returned as SketchPoint3D. Code that handles both constraint
            // kinds must branch on the interface, because the 2D and 3D entity types are unrelated
            // here.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(84000002)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
    }
    
    /// <summary>Object MidpointConstraintProxy</summary>
    [System.Runtime.InteropServices.GuidAttribute("C7A68CE3-14FA-11D6-8E01-0010B541CAA8")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MidpointConstraintProxy
    {
        /// <summary>Property Type</summary>
        [DispId(2130706435)]
        ObjectTypeEnum Type
        {
            // The proxy interface is not derived from MidpointConstraint, even though it declares
            // the same members with the same DispIds. It therefore cannot be passed where a
            // MidpointConstraint is expected; use NativeObject below instead.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706435)]
            get;
        }
        
        /// <summary>Property Application</summary>
        [DispId(2130706433)]
        object Application
        {
            // The Application getter again returns the top-level object as untyped IDispatch, the
            // same as on the non-proxy constraint.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706433)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            get;
        }
        
        /// <summary>Property Parent</summary>
        [DispId(2130706434)]
        Sketch Parent
        {
            // The proxy still reports a 2D Sketch as its Parent, using the same DispId and
            // marshalling as the non-proxy constraint.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706434)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>DISPID Function Delete</summary>
        [DispId(83907585)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
        
        /// <summary>Property AttributeSets</summary>
        [DispId(2130706452)]
        AttributeSets AttributeSets
        {
            // AttributeSets uses the shared DispId. The Delete above and the Deletable below reuse
            // the 2D constraint's ids exactly.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(2130706452)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>DISPID Function GetReferenceKey</summary>
        [DispId(2130706454)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetReferenceKey([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=System.Runtime.InteropServices.VarEnum.VT_UI1)] ref byte[] ReferenceKey, [System.Runtime.InteropServices.In()] int KeyContext = 0);
        
        /// <summary>Property Deletable</summary>
        [DispId(83907586)]
        bool Deletable
        {
            // Deletable is read from the proxy object itself, converted from VARIANT_BOOL. Any
            // link to the native constraint's value is decided by the server.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83907586)]
            get;
        }
        
        /// <summary>Property Point</summary>
        [DispId(83902721)]
        SketchPoint Point
        {
            // Point and Line are returned as the plain 2D entity interfaces, with the same DispIds
            // that the non-proxy constraint uses.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83902721)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>Property Line</summary>
        [DispId(83902722)]
        SketchLine Line
        {
            // As on the non-proxy interface, Line's DispId directly follows Point's, and the
            // returned wrapper is a SketchLine.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(83902722)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>Property NativeObject</summary>
        [DispId(67114033)]
        MidpointConstraint NativeObject
        {
            // NativeObject returns the proxy's underlying constraint as a MidpointConstraint. This
            // is how code obtains an object that is usable where the non-proxy interface is
            // required.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(67114033)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>Property ContainingOccurrence</summary>
        [DispId(67114035)]
        ComponentOccurrence ContainingOccurrence
        {
            // ContainingOccurrence returns the component occurrence through which the proxy is
            // reached. It is the final member of the proxy; the mini-toolbar classes that follow
            // expose only Delete directly, and they raise OnClick through their sink interfaces
            // and the two delegates at the end.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [DispId(67114035)]
            [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
    }
    
    /// <summary>Object MiniToolbarButtonClass</summary>
    [ComSourceInterfaces("Inventor.MiniToolbarButtonSink\x0\x0")]
    [DefaultMemberAttribute("Type")]
    [System.Runtime.InteropServices.GuidAttribute("06C9E562-0C16-4D86-8EB7-2513D279C81C")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImport()]
    public class MiniToolbarButtonClass : MiniToolbarButtonObject, MiniToolbarButton, MiniToolbarButtonSink_Event
    {
        /// <summary>DISPID Function Delete</summary>
        [DispId(50443267)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
    }
    
    /// <summary>Dispinterface MiniToolbarButtonObject</summary>
    [DefaultMemberAttribute("Type")]
    [System.Runtime.InteropServices.GuidAttribute("F6A7B996-5EB9-4DC4-99D9-3919C36FB802")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MiniToolbarButtonObject
    {
        /// <summary>DISPID Function Delete</summary>
        [DispId(50443267)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
    }
    
    /// <summary>Dispinterface MiniToolbarButtonSink</summary>
    [System.Runtime.InteropServices.GuidAttribute("54D7BD09-6FA0-46F5-B427-F2432560A8C3")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MiniToolbarButtonSink
    {
        
        /// <summary>DISPID Function OnClick</summary>
        [DispId(50443649)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnClick();
    }
    
    /// <summary>Object MiniToolbarCheckBoxClass</summary>
    [ComSourceInterfaces("Inventor.MiniToolbarCheckBoxSink\x0\x0")]
    [DefaultMemberAttribute("Type")]
    [System.Runtime.InteropServices.GuidAttribute("16ADC90A-A29D-40A9-93E4-4C858E8C7830")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImport()]
    public class MiniToolbarCheckBoxClass : MiniToolbarCheckBoxObject, MiniToolbarCheckBox, MiniToolbarCheckBoxSink_Event
    {
        /// <summary>DISPID Function Delete</summary>
        [DispId(50443267)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
    }
    
    /// <summary>Dispinterface MiniToolbarCheckBoxObject</summary>
    [DefaultMemberAttribute("Type")]
    [System.Runtime.InteropServices.GuidAttribute("3D7599FE-1A8A-47D8-A353-5C48B819A55D")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MiniToolbarCheckBoxObject
    {
        /// <summary>DISPID Function Delete</summary>
        [DispId(50443267)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Delete();
    }
    
    /// <summary>Dispinterface MiniToolbarCheckBoxSink</summary>
    [System.Runtime.InteropServices.GuidAttribute("7DDF539F-7AFE-44BD-BAF9-BBAE51A93721")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.ComImport()]
    public interface MiniToolbarCheckBoxSink
    {
        
        /// <summary>DISPID Function OnClick</summary>
        [DispId(50443905)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnClick();
    }
    
    /// <summary>Object MiniToolbarClass</summary>
    [ComSourceInterfaces("Inventor.MiniToolbarSink\x0\x0")]
    [DefaultMemberAttribute("Type")]
    [System.Runtime.InteropServices.GuidAttribute("D5DA4F07-3728-4B95-9D14-5FF0ED96992E")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImport()]
    public class MiniToolbarClass : MiniToolbarObject, MiniToolbar, MiniToolbarSink_Event
    {
        /// <summary>DISPID Function Delete</summary>
        [DispId(50441217)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
    }
    /// <summary> method for Event MiniToolbarButtonSink_Event::OnClick </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void MiniToolbarButtonSink_OnClickEventHandler();
    /// <summary> method for Event MiniToolbarCheckBoxSink_Event::OnClick </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void MiniToolbarCheckBoxSink_OnClickEventHandler();
}
#pragma warning restore 1591
