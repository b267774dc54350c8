using System;
using System.Runtime.InteropServices;

namespace LotusManager
{
	/// <summary>
	/// Enum for Window Messages sent to our form and from our form
	/// </summary>
	public enum WindowMessage 
	{
		WM_ACTIVATE = 0x6,
		WM_ACTIVATEAPP = 0x001C,
		WM_COPYDATA = 0x4A,
		WM_USER = 0x400
	}

	//http://msdn2.microsoft.com/en-us/library/ms633671.aspx
	[StructLayout(LayoutKind.Sequential)]
	public struct COPYDATASTRUCT
	{
		/// <summary>
		/// Holds a message code so the receiving form can tell apart the kinds of message sent.
		/// </summary>
		public IntPtr dwData; // You can use dwData to hold an int value
		// We use this field to hold a message code so that our Form can distinguish different
		// messages that may be sent.
		public int cbData; // Represents the number of bytes in lpData
		/// <summary>
		/// Marshalled as an ANSI string; cbData must give its byte count.
		/// </summary>
		[MarshalAs(UnmanagedType.LPStr)]
		public string lpData; // Contains the Data to send to application
	}

	public enum EmailStorageFormat { Auto, Html, PlainText, Eml }

	public enum ImportDocumentAction { SaveNormally, Replace, Rename, Skip }

	public enum ImportDocumentResult { Success, Failure, Skipped }
}
