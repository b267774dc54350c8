/*
 * Declares a dual COM interface, extending IRenditionQueue2 and IRenditionQueue, so managed code
 * can call the rendition queue. Calls can update one document's rendition, alone or with an
 * options string. They can also open a batch with a commit size and then commit or roll it back,
 * each passing the services object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

using FenveTor.InnoCielo.Interop.AMEdmUI;

namespace FenveTor.Publisher.MeridianUI {

    [ComImport]
    [Guid("83BE3BCE-418C-4EF0-8C3B-E9273AA82DE6")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    internal interface _IRenditionQueue3 : IRenditionQueue2, IRenditionQueue {

        /// <summary>
        /// InternalCall with Runtime code type means the CLR supplies each body through COM
        /// interop.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void UpdateRendition([In, MarshalAs(UnmanagedType.IDispatch)] object document, [In, MarshalAs(UnmanagedType.IDispatch)] object services);

        /// <summary>
        /// commitSize is passed unchanged to the COM side. Its meaning is defined by that
        /// implementation.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void BeginBatch([In, MarshalAs(UnmanagedType.IDispatch)] object services, [In] int commitSize);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void CommitBatch([In, MarshalAs(UnmanagedType.IDispatch)] object services);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void RollbackBatch([In, MarshalAs(UnmanagedType.IDispatch)] object services);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void UpdateRenditionEx([In, MarshalAs(UnmanagedType.IDispatch)] object document, [In, MarshalAs(UnmanagedType.IDispatch)] object services, [In, MarshalAs(UnmanagedType.BStr)] string options);
    }
}
