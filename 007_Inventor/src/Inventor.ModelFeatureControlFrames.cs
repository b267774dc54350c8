/*
 * Declares the dispatch contract for a collection of frames. Count and the default indexer reach
 * existing items, Add creates one with no arguments, and CreateFeatureControlFrameRows builds a
 * rows object of the type that ModelFeatureControlFrame.FeatureControlFrameRows accepts.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Inventor
{
	#region ModelFeatureControlFrames

	/// <summary>
	/// DispatchInterface ModelFeatureControlFrames
	/// </summary>
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("01711A84-0018-4452-A736-D9292E754D38")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface ModelFeatureControlFrames
	{
		#region Properties

		/// <summary>
		/// Unlike the item interfaces, Application comes back as a plain object marshaled from
		/// IDispatch, so callers cast it before use.
		/// </summary>
		[DispId(2130706433)]
		object Application
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706433)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(2130706438)]
		int Count
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706438)]
			get;
		}

		[DispId(2130706435)]
		ObjectTypeEnum Type
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2130706435)]
			get;
		}

		/// <summary>
		/// DispId 0 marks the default member. Index is marshaled as a VARIANT, so the host, not
		/// this declaration, decides which kinds of key it accepts.
		/// </summary>
		[DispId(0)]
		FeatureControlFrame this[[In] [MarshalAs(UnmanagedType.Struct)] object Index]
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(0)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		#endregion
		#region Methods

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84023809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		FeatureControlFrame Add();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(84023810)]
		[return: MarshalAs(UnmanagedType.Interface)]
		FeatureControlFrameRows CreateFeatureControlFrameRows();

		#endregion
	}

	#endregion
}
