/*
 * Declares a hidden, creatable COM class for an out-of-process server, together with the hidden
 * dispatch interface that the class implements. Because the class is ComImport, new
 * OutOfProcessInventorServerClass() asks COM to create the object from the class GUID. Each extern
 * method then forwards to the matching member of that object. The class and the interface list the
 * same four members with the same DispIds, so the two must be kept in step.
 */
using System;
using System.Runtime.InteropServices;
using stdole;
using System.Runtime.CompilerServices;

namespace Inventor
{
	/// <summary>
	/// ClassInterfaceType.None means no extra class interface is generated. Callers reach the
	/// object only through the interfaces in its base list.
	/// </summary>
	[ComImport()]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((System.Int16)(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FCanCreate))]
	[Guid("D4F6BE55-A3E1-4420-BCBB-9E2E98A87226")]
	public class OutOfProcessInventorServerClass
		: OutOfProcessInventorServerObject, OutOfProcessInventorServer
	{
		/// <summary>
		/// pdwRegister is an out parameter, so the caller must supply a variable to receive the
		/// value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden), DispId(50434050)]
		public virtual extern void RegisterServerObject([In] int dwFlags, out int pdwRegister);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden), DispId(50434051)]
		public virtual extern void RevokeServerObject([In] int dwRegister);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden), DispId(50434053)]
		public virtual extern void UnloadServer();
		/// <summary>
		/// The string is marshaled as a BSTR. A null string reaches the server as a null BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden), DispId(50433542)]
		public virtual extern void SetEnvironmentVariable([In, MarshalAs(UnmanagedType.BStr)] string bstrEnvStr);
	}
    
	[ComImport()]
    [TypeLibType((System.Int16)(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable))]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("5ABB74D4-90C9-490E-A58F-A2FE0986AFBC")]
	public interface OutOfProcessInventorServerObject
	{
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(50434050)]
        [TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden)]
		void RegisterServerObject([In] int dwFlags, out int pdwRegister);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(50434051)]
        [TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden)]
        void RevokeServerObject([In] int dwRegister);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(50434053)]
        [TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden)]
        void UnloadServer();
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(50433542)]
        [TypeLibFunc((System.Int16)TypeLibFuncFlags.FHidden)]
        void SetEnvironmentVariable([In, MarshalAs(UnmanagedType.BStr)] string bstrEnvStr);
	}
}
