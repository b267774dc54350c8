namespace Inventor
{
    /// <summary>
    /// Declared as an IDispatch-only interface, so every call goes through the dispatch ID on each
    /// member rather than through member order. The dispatch IDs and the GUID must stay exactly as
    /// the server defines them, or binding and casts to this interface fail. In GetDisplayGeometry,
    /// VertexCoordinates holds one X, Y pair per point, so its length is twice VertexCount. For
    /// example, two polylines of 3 and 4 points give a VertexCount of 7 and 14 coordinates.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4112)))]
    [global::System.Runtime.InteropServices.GuidAttribute("098FDC37-8060-4944-AD0E-B55FEC55CA8C")]
    public interface DiameterModelDimension
    {
        
        // Summary:
        //     Reference to the Application object.
        //
        // Returns:
        //     Returns the Application object.
        [global::System.Runtime.InteropServices.DispIdAttribute(2130706433)]
        Application Application
        {
            // The accessor repeats the property's dispatch ID, and the two must agree. The return
            // is marshaled as a COM interface pointer, so the caller holds a runtime wrapper that
            // keeps the server object alive until it is released.
            [global::System.Runtime.InteropServices.DispIdAttribute(2130706433)]
            [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Summary:
        //     Returns the AttributeSets object.
        //
        // Returns:
        //     Returns the AttributeSets object.
        [global::System.Runtime.InteropServices.DispIdAttribute(2130706452)]
        AttributeSets AttributeSets
        {
            // Marshaled as an interface pointer like Application. Each read hands back a wrapper
            // around the server's collection, not a managed copy of the attribute data.
            [global::System.Runtime.InteropServices.DispIdAttribute(2130706452)]
            [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Summary:
        //     Returns the Component Definition that owns this dimension.
        //
        // Returns:
        //     Returns a ComponentDefinition.
        [global::System.Runtime.InteropServices.DispIdAttribute(2130706434)]
        ComponentDefinition Parent
        {
            // The owning component definition comes back as an interface pointer. Holding it keeps
            // that server object referenced for as long as the wrapper lives.
            [global::System.Runtime.InteropServices.DispIdAttribute(2130706434)]
            [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Summary:
        //     Returns the type of this object.
        //
        // Returns:
        //     Returns a member of the ObjectTypeEnum enumeration.
        [global::System.Runtime.InteropServices.DispIdAttribute(2130706435)]
        ObjectTypeEnum Type
        {
            // The enum needs no MarshalAs attribute because it crosses the boundary as its
            // underlying integer. A value the enum does not name can still arrive and should be
            // handled.
            [global::System.Runtime.InteropServices.DispIdAttribute(2130706435)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Summary:
        //     Returns a byte array that serves as a reference key for this object.
        //
        // Parameters:
        //   ReferenceKey:
        //     A 0 based byte array.
        //
        //   KeyContext:
        //     Optional key context. Defaults to 0.
        [global::System.Runtime.InteropServices.DispIdAttribute(2130706454)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetReferenceKey(
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=global::System.Runtime.InteropServices.VarEnum.VT_UI1)] ref byte[] ReferenceKey, 
                    [global::System.Runtime.InteropServices.InAttribute()] int KeyContext = 0);
        
        // Summary:
        //     Deletes this model dimension.
        [global::System.Runtime.InteropServices.DispIdAttribute(84020225)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Delete();
        
        // Summary:
        //     Returns the 2D geometry used to display the diameter model dimension as
        //     groups of polylines.
        //
        // Parameters:
        //   GroupCount:
        //     Returns the number of groups.
        //
        //   PolylinesPerGroup:
        //     An array of integers indicating the number of polylines in each group.
        //
        //   FilledGroups:
        //     An array of Boolean values indicating for each group whether it forms a
        //     filled, closed shape.
        //
        //   PolylineCount:
        //     Returns the cumulative number of polylines in all groups.
        //
        //   PolylineLengths:
        //     An integer array indicating the number of points in each polyline.
        //
        //   VertexCount:
        //     Returns the cumulative number of points in all polylines.
        //
        //   VertexCoordinates:
        //     An array of vertex coordinates holding an X, Y pair for each point.
        [global::System.Runtime.InteropServices.DispIdAttribute(84020226)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int GetDisplayGeometry(
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int GroupCount, 
                    [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=global::System.Runtime.InteropServices.VarEnum.VT_I4)] out int[] PolylinesPerGroup, 
                    [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=global::System.Runtime.InteropServices.VarEnum.VT_BOOL)] out bool[] FilledGroups, 
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int PolylineCount, 
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=global::System.Runtime.InteropServices.VarEnum.VT_I4)] ref int[] PolylineLengths, 
                    [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int VertexCount, 
                    [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType=global::System.Runtime.InteropServices.VarEnum.VT_R8)] out double[] VertexCoordinates);
        
        // Summary:
        //     Returns the health status of the diameter model dimension.
        //
        // Returns:
        //     Returns a member of the HealthStatusEnum enumeration.
        [global::System.Runtime.InteropServices.DispIdAttribute(84020228)]
        HealthStatusEnum HealthStatus
        {
            // Read-only and marshaled as an integer like Type. A caller that switches on the
            // result needs a default branch for values it does not name.
            [global::System.Runtime.InteropServices.DispIdAttribute(84020228)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        // Summary:
        //     Gets or sets whether the diameter model dimension is visible.
        [global::System.Runtime.InteropServices.DispIdAttribute(84020229)]
        bool Visible
        {
            // Through IDispatch the flag travels as a COM VARIANT_BOOL and is converted to a .NET
            // bool on return.
            [global::System.Runtime.InteropServices.DispIdAttribute(84020229)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            // The value only flows into the server. Showing or hiding the dimension happens
            // through this setter, and no separate method exists for it.
            [global::System.Runtime.InteropServices.DispIdAttribute(84020229)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: global::System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        // Summary:
        //     Returns the ModelDimensionDefinition object.
        //
        // Returns:
        //     Returns the ModelDimensionDefinition object.
        [global::System.Runtime.InteropServices.DispIdAttribute(84020737)]
        ModelDimensionDefinition Definition
        {
            // The definition is returned as an interface pointer. Changes made to the returned
            // object act on the server's object, not on a managed copy.
            [global::System.Runtime.InteropServices.DispIdAttribute(84020737)]
            [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            // The assigned definition is passed to the server as a COM interface pointer. It must
            // share the getter's dispatch ID so that reads and writes reach the same property.
            [global::System.Runtime.InteropServices.DispIdAttribute(84020737)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: global::System.Runtime.InteropServices.InAttribute()]
            [param: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }
        
        // Summary:
        //     Returns the model value of the dimension.
        //
        // Returns:
        //     Returns the value of the dimension in the model.
        [global::System.Runtime.InteropServices.DispIdAttribute(84020738)]
        double ModelValue
        {
            // Only a getter is declared, so the model value cannot be assigned through this
            // interface.
            [global::System.Runtime.InteropServices.DispIdAttribute(84020738)]
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
    }
}
