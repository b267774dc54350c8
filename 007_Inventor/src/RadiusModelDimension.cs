using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace Inventor
{
	/// <summary>
	///Provides access to a radius dimension placed on the model of a ComponentDefinition.
	/// </summary>
	[ComImport]
	[Guid("672C4DAF-1B67-4131-8F53-9274F42E44E9")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface RadiusModelDimension
	{
		/// <summary>
		///Returns the Inventor application object.
		/// </summary>
		[DispId(2130706433)]
		Application Application
		{
			// Calls on this interface are bound through IDispatch by DispId, not by member
			// position. Each id must match the application's type library, and the order of
			// members here has no effect.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706433)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		///Returns the collection of all attribute sets assigned to the dimension.
		/// </summary>
		[DispId(2130706452)]
		AttributeSets AttributeSets
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706452)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		///Returns the ComponentDefinition object of the part or assembly that owns this
		///dimension.
		/// </summary>
		[DispId(2130706434)]
		ComponentDefinition Parent
		{
			// Returns the owning ComponentDefinition as a COM interface, which may be a part or an
			// assembly definition.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706434)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		///Returns the type of this object.
		/// </summary>
		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706435)]
			get;
		}

		/// <summary>Method
		///Creates a unique key that references this dimension.
		/// </summary>
		/// <param name="ReferenceKey">[OutIn] Byte** [Byte]</param>
		/// <param name="KeyContext">[In][optional] Int32</param>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2130706454)]
		void GetReferenceKey([In][Out][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_UI1)] ref Byte [] ReferenceKey, [In][Optional] [DefaultParameterValue(0)] int KeyContext);

		/// <summary>Method
		///Deletes this dimension.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020225)]
		void Delete();

		/// <summary>Method
		///Returns an array of points and a list of lengths and offset indicies that can be 
		///used to display the model dimension in 
		///graphics space.
		/// </summary>
		/// <param name="GroupCount">[OutIn] Int32</param>
		/// <param name="PolylinesPerGroup">[Out] Int32** [Int32]</param>
		/// <param name="FilledGroups">[Out] Boolean** [Boolean]</param>
		/// <param name="PolylineCount">[OutIn] Int32</param>
		/// <param name="PolylineLengths">[OutIn] Int32** [Int32]</param>
		/// <param name="VertexCount">[OutIn] Int32</param>
		/// <param name="VertexCoordinates">[Out] Double** [Double]</param>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84020226)]
		int GetDisplayGeometry([In][Out] ref int GroupCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)][Out] out int [] PolylinesPerGroup, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BOOL)][Out] out bool [] FilledGroups, [In][Out] ref int PolylineCount, [In][Out][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)] ref int [] PolylineLengths, [In][Out] ref int VertexCount, [MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_R8)][Out] out double [] VertexCoordinates);

		/// <summary>
		///Status of this dimension in the model.  Healthy if the dimension is up to date 
		///with the model; or needs solve if the dimension is out of date with the model.
		/// </summary>
		[DispId(84020228)]
		HealthStatusEnum HealthStatus
		{
			// Read-only. A status other than healthy means the dimension is out of date with the
			// model, so a cached ModelValue may not match the current geometry.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020228)]
			get;
		}

		/// <summary>
		///Controls visibility of this dimension in the window.
		/// </summary>
		[DispId(84020229)]
		bool Visible
		{
			// Getter and setter share DispId 84020229. IDispatch tells them apart only by the
			// invoke flag (property get or put), so the two ids must stay equal.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020229)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020229)]
			[param: In]
			set;
		}

		/// <summary>
		///Returns the definition of this model dimension
		/// </summary>
		[DispId(84020737)]
		ModelDimensionDefinition Definition
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020737)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			// Shares DispId 84020737 with the getter. The value is marshalled as a COM interface
			// pointer.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020737)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		///Cached value of this dimension.  When Definition.EvaluateModel is false this 
		///property is the dimensions value that was recorded the last time the model 
		///regens.  When Definition.EvaluateModel is true the value of this dimension is 
		///determined via a model lookup of the dimensions AssociatedModelPart.
		/// </summary>
		[DispId(84020738)]
		double ModelValue
		{
			// Read-only. Per the summary, Definition.EvaluateModel decides whether this is the
			// value recorded at the last regen or a live lookup, so read it after any change to
			// Definition.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(84020738)]
			get;
		}
	}
}
