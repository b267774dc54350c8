/*
 * Declares the hidden dispatch sink that the COM source calls on command bar selection, plus a
 * matching delegate type for .NET handlers.
 */
using System;
using System.Runtime.InteropServices;
using stdole;
using System.Runtime.CompilerServices;

namespace Inventor
{
    [TypeLibType((System.Int16)(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)), Guid("30A44C19-C3F4-483B-8835-A0A13B849AC0")]
	[ComImport()]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface PanelBarEventsSink
	{
        /// <summary>
        /// HandlingCode is an out parameter, so every implementation must assign it before
        /// returning. BeforeOrAfter carries the EventTimingEnum value for this call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3148293)]
		void OnCommandBarSelection([In, MarshalAs(UnmanagedType.Interface)]CommandBar CommandBarObject, [In]EventTimingEnum BeforeOrAfter, [In, MarshalAs(UnmanagedType.Interface)]NameValueMap Context, out HandlingCodeEnum HandlingCode);
	}

	/// <summary>
	/// ComVisible(false) keeps the delegate out of COM. Its parameters mirror the sink method
	/// exactly, so a handler written for one fits the other.
	/// </summary>
	[ComVisible(false)]
	public delegate void PanelBarEventsSink_OnCommandBarSelectionEventHandler([In, MarshalAs(UnmanagedType.Interface)]CommandBar CommandBarObject, [In]EventTimingEnum BeforeOrAfter, [In, MarshalAs(UnmanagedType.Interface)]NameValueMap Context, out HandlingCodeEnum HandlingCode);
}
