/*
 * Declares a COM interface through which managed code calls a COM object, marshalling every object
 * argument as an IDispatch pointer.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace FenveTor.Publisher.MeridianUI {

    /// <summary>
    /// The runtime binds calls by this Guid and by the order of the members, so neither may change
    /// unless the COM interface changes too.
    /// </summary>
    [ComImport]
    [Guid("03727F26-B800-4032-A343-03E02960BDE0")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    internal interface _IRenditionQueue2 : FenveTor.InnoCielo.Interop.AMEdmUI.IRenditionQueue {
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateRendition([In] [MarshalAs(UnmanagedType.IDispatch)] object Document, [In] [MarshalAs(UnmanagedType.IDispatch)] object Services);

        /// <summary>
        /// Callers may omit commitSize, in which case 0 is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void BeginBatch([In] [MarshalAs(UnmanagedType.IDispatch)] object services, [In] int commitSize = 0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        void CommitBatch([In] [MarshalAs(UnmanagedType.IDispatch)] object services);

        [MethodImpl(MethodImplOptions.InternalCall)]
        void RollbackBatch([In] [MarshalAs(UnmanagedType.IDispatch)] object services);
    }
}
