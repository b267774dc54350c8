/*
 * Connects a native asset-dialog struct to managed tag-sync form code and to tag collection types.
 * InitDialog copies the path into heap memory. ShowDialog, CloseDialog and OnDialogClosed each
 * call RegisterResolver, which uses that path, before running form code, and they pass any managed
 * exception to ReportException. GCHandles stored in the struct keep the resolver, its delegate and
 * the form object reachable between native calls. CTagObject and CAssetsCollection expose tag data
 * through the IIcTagObject and IIcAssetsCollection interfaces, and CFormClosedEventHandler routes
 * a form-closed event back to OnDialogClosed.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.IO;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Security;

using FenveTor.InnoCielo.Interop.ICTagExtractor;
using FenveTor.AssetManagement.UI.AutoCadTagSync;

internal partial class AssetDialogModule
{
	// msvcrt's malloc, as a managed method: memory from the process heap.
	internal unsafe static void* malloc(uint p0)
	{
		// Memory comes from AllocHGlobal, so the FreeHGlobal call in ReleaseString is the matching
		// release for strings allocated here.
		return (void*)Marshal.AllocHGlobal((int)p0);
	}

	// user32's MessageBoxW, as a managed method: a message box owned by the window.
	internal unsafe static int MessageBoxW(HWND__* p0, char* p1, char* p2, uint p3)
	{
		// Control.FromHandle yields null for a window that is not a managed control, and the box
		// then has no owner. Of the native flags only bit 0x10 is read, and it picks the error
		// icon. The buttons are always a single OK.
		return (int)MessageBox.Show(Control.FromHandle((IntPtr)p0), new string(p1), new string(p2), MessageBoxButtons.OK, ((p3 & 0x10) != 0) ? MessageBoxIcon.Error : MessageBoxIcon.None);
	}

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern void delete(void* p0);

	// The CAD program's hotspot update, as a managed method: the CAD program stand-in records it.
	internal unsafe static int AmCMD_UpdateHotspots()
	{
		CadCalls.Record("AmCMD_UpdateHotspots");
		return 0;
	}

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern CManagStrBase* ConstructManagStr(CManagStrBase* p0);

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	internal unsafe static extern void DestructManagStr(CManagStrBase* p0);

	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	[SuppressUnmanagedCodeSecurity]
	internal unsafe static extern int AssignManagStr(CManagStrBase* p0, char* p1);

	// The native string release, as a managed method: frees a string malloc gave and clears its pointer.
	internal unsafe static void ReleaseString(CManagStrBase* p0, char** p1)
	{
		// The pointer is cleared after freeing, so releasing the same slot a second time does
		// nothing.
		if (*p1 != null)
		{
			Marshal.FreeHGlobal((IntPtr)(*p1));
			*p1 = null;
		}
	}

	[SuppressUnmanagedCodeSecurity]
	[MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	internal unsafe static extern void SizedDelete(void* p0, uint p1);

	internal unsafe static void InitDialogBase(CAssetDlgBase* s, HWND__* hMain, char* pwcPath)
	{
	}

	internal unsafe static void CloseDialogBase(CAssetDlgBase* s)
	{
	}

	internal unsafe static void ShowDialogBase(CAssetDlgBase* s, char* pwcFileName, CTagStorageBase* pcTagStorage)
	{
	}

	internal unsafe static void InitDialog(CAssetDialogImpl* s, HWND__* hMain, char* pwcPath)
	{
		s->m_hMain = hMain;
		// Any earlier copy is freed first, so a repeated InitDialog replaces the path without
		// leaking it. A null pwcPath leaves the path cleared.
		ReleaseString(&s->m_csEMan, &s->m_pwcPath);
		if (pwcPath != null)
		{
			char* ptr = pwcPath;
			// Scans for the 16-bit zero terminator and stops on it, so for "abc" ptr ends 6 bytes
			// past the start.
			if (*(short*)pwcPath != 0)
			{
				do
				{
					ptr = (char*)((nint)ptr + 2);
				}
				while (*(short*)ptr != 0);
			}
			// Halving the byte distance gives the character count, and room for the terminator is
			// added: "abc" gives 6>>1=3, then 3*2+2=8 bytes.
			char* pathCopy = (char*)malloc((uint)(int)(((nint)ptr - (nint)pwcPath >> 1) * 2 + 2));
			s->m_pwcPath = pathCopy;
			if (pathCopy != null)
			{
				char* source = pwcPath;
				char* target = pathCopy;
				short num;
				// The test on num comes after the store, so the terminator is copied as well.
				do
				{
					num = *(short*)source;
					*(short*)target = num;
					source = (char*)((nint)source + 2);
					target = (char*)((nint)target + 2);
				}
				while (num != 0);
			}
		}
	}

	internal unsafe static void ShowDialog(CAssetDialogImpl* s, char* pwcFileName, CTagStorageBase* pcTagStorage)
	{
		// Nothing happens when either the file name or the storage is null. The AssemblyResolve
		// handler is attached before any form code can trigger assembly loads.
		if (pcTagStorage != null && pwcFileName != null)
		{
			RegisterResolver(s);
			try
			{
				s->m_pTagStorage = pcTagStorage;
				ShowTagSyncForm(s, pwcFileName, pcTagStorage);
			}
			catch (Exception ex)
			{
				// Managed exceptions are not allowed to escape back into native callers; they are
				// handed to ReportException with the main window handle.
				ReportException(s, s->m_hMain, ex);
			}
			return;
		}
	}

	internal unsafe static void CloseDialog(CAssetDialogImpl* s)
	{
		// Uses the same resolver-then-try wrapper as ShowDialog, so the resolver is attached here
		// even if ShowDialog never ran, as long as InitDialog stored a path.
		RegisterResolver(s);
		try
		{
			CloseTagSyncForm(s);
		}
		catch (Exception ex)
		{
			ReportException(s, s->m_hMain, ex);
		}
	}

	internal unsafe static void OnDialogClosed(CAssetDialogImpl* s)
	{
		// Runs after the form has closed and calls ReleaseTagSyncForm inside the same
		// resolver-and-catch wrapper.
		RegisterResolver(s);
		try
		{
			ReleaseTagSyncForm(s);
		}
		catch (Exception ex)
		{
			ReportException(s, s->m_hMain, ex);
		}
	}

	internal unsafe static void RegisterResolver(CAssetDialogImpl* s)
	{
		// Registration happens once per dialog, and a non-null m_hResHandl marks it as done. With
		// no stored path nothing is registered, so a later call made after InitDialog can still
		// register.
		if (s->m_hResHandl == null)
		{
			char* pwcPath = s->m_pwcPath;
			if (pwcPath != null)
			{
				AssemblyResolver assemblyResolver = new AssemblyResolver(pwcPath);
				AppDomain currentDomain = AppDomain.CurrentDomain;
				// The delegate is kept in a local so the instance that is subscribed is the same
				// one held by a GCHandle, which UnregisterResolver needs later.
				ResolveEventHandler resolveEventHandler = assemblyResolver.ResolveHandler;
				currentDomain.AssemblyResolve += resolveEventHandler;
				// Both handles are stored as raw pointers in the native struct, and the resolver
				// handle also serves as the registered flag.
				s->m_hResHandl = ((IntPtr)GCHandle.Alloc(assemblyResolver)).ToPointer();
				s->m_hResHandlRef = ((IntPtr)GCHandle.Alloc(resolveEventHandler)).ToPointer();
			}
		}
	}

	internal unsafe static void UnregisterResolver(CAssetDialogImpl* s)
	{
		if (s->m_hResHandl != null)
		{
			// Rebuilds the delegate from its stored handle so the subscribed handler can be
			// removed. Both slots are then passed to FreeHandleSlot.
			GCHandle gCHandle = (GCHandle)new IntPtr(s->m_hResHandlRef);
			ResolveEventHandler resolveEventHandler = (ResolveEventHandler)gCHandle.Target;
			AppDomain.CurrentDomain.AssemblyResolve -= resolveEventHandler;
			CManagStrBase* stringHelper = &s->m_csEMan;
			FreeHandleSlot(stringHelper, &s->m_hResHandl);
			FreeHandleSlot(stringHelper, &s->m_hResHandlRef);
		}
	}

	internal unsafe static void CloseTagSyncForm(CAssetDialogImpl* s)
	{
		// The form's GCHandle is read as an int from a fixed byte offset into the struct. Zero
		// means no handle is stored, and nothing is done.
		CAssetDialogImpl* ptr = (CAssetDialogImpl*)((nint)s + 56);
		int num = *(int*)ptr;

		if (num != 0)
		{
			GCHandle targ = (GCHandle)new IntPtr(num);
			AutoCadTagSyncForm autoCadTagSyncForm = (AutoCadTagSyncForm)targ.Target;
			// The handle's target may be null, hence the conditional Close. The slot is passed to
			// FreeHandleSlot in either case.
			autoCadTagSyncForm?.Close();
			FreeHandleSlot(&s->m_csEMan, (void**)ptr);
		}
	}
}

/// <summary>
/// Holds the native dialog pointer and forwards FormClosed to OnDialogClosed. A null pointer makes
/// the event do nothing.
/// </summary>
public class CFormClosedEventHandler
{
	public unsafe CAssetDialogImpl* m_pLinker;

	public unsafe CFormClosedEventHandler(CAssetDialogImpl* pLinker)
	{
		m_pLinker = pLinker;
	}

	public unsafe void FormClosedHandlerProc(object sender, FormClosedEventArgs args)
	{
		CAssetDialogImpl* pLinker = m_pLinker;
		if (null != pLinker)
		{
			AssetDialogModule.OnDialogClosed(pLinker);
		}
	}
}

public partial class AssemblyResolver
{
	private string m_szPath;

	private string m_szMask;

	/// <summary>
	/// Keeps only the directory part of the given path, together with a fixed assembly-name prefix.
	/// </summary>
	public unsafe AssemblyResolver(char* pwcPath)
	{
		m_szPath = Path.GetDirectoryName(new string(pwcPath));
		m_szMask = "FenveTor.";
	}
}

public class WindowWrapper : IWin32Window
{
	private nint m_hWnd;

	/// <summary>
	/// The boxed value must be an nint, because the unboxing cast throws InvalidCastException for
	/// any other type.
	/// </summary>
	public WindowWrapper(ValueType handle)
	{
		m_hWnd = (nint)handle;
	}

	public virtual nint Handle
	{
		get
		{
			return m_hWnd;
		}
	}
}

public partial class CTagObject : IIcTagObject
{
	public unsafe CAssetDialogImpl* m_pLinker;

	public bool m_fCanModify;

	private string m_psTagPropName;

	private string m_psTagValue;

	private string m_psTagType;

	private string m_psCoordinateX;

	private string m_psCoordinateY;

	private string m_psLayerName;

	private string m_psTypeDispName;

	private long m_i64ObjID;

	private unsafe CTagEntryBase* m_pTagEntry;

	/// <summary>
	/// The getter maps an empty value to "". The setter checks only when a linker is attached: a
	/// read-only drawing raises an exception first, and a missing property name raises one after
	/// that.
	/// </summary>
	public virtual unsafe string Tag
	{
		get
		{
			if (m_psTagValue.Length > 0)
			{
				return m_psTagValue;
			}
			return "";
		}
		set
		{
			if (m_pLinker != null)
			{
				if (!m_fCanModify)
				{
					throw new Exception("The drawing is read only.");
				}
				if (m_psTagPropName == null)
				{
					throw new Exception("The tag value is read only.");
				}
			}
		}
	}

	public virtual string TagType
	{
		get
		{
			return m_psTagType;
		}
	}

	/// <summary>
	/// Returns false whatever m_fCanModify holds.
	/// </summary>
	public virtual bool CanModifyDrawing
	{
		[return: MarshalAs(UnmanagedType.U1)]
		get
		{
			return false;
		}
	}

	public virtual string CoordinateX
	{
		get
		{
			return m_psCoordinateX;
		}
	}

	public virtual string CoordinateY
	{
		get
		{
			return m_psCoordinateY;
		}
	}

	[return: MarshalAs(UnmanagedType.U1)]
	unsafe bool IIcTagObject.get_IsPropertyExist(string Name)
	{
		// Only the two predefined names count. Any other name, including null, reports false.
		bool result = false;
		if (IsLayerProperty(Name) || IsDispNameProperty(Name))
		{
			result = true;
		}
		return result;
	}

	/// <summary>
	/// An unknown name yields an empty string, not null or an exception.
	/// </summary>
	public virtual object GetPropertyValue(string Name)
	{
		if (IsLayerProperty(Name))
		{
			return m_psLayerName;
		}
		if (IsDispNameProperty(Name))
		{
			return m_psTypeDispName;
		}
		return "";
	}

	public virtual unsafe void SetPropertyValue(string Name, object value)
	{
		if (!IsLayerProperty(Name) && !IsDispNameProperty(Name) && m_pLinker != null && value != null)
		{
			value.ToString();
		}
	}

	private void MakeObjectID()
	{
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool IsLayerProperty(string psName)
	{
		bool result = false;
		// OrdinalIgnoreCase makes "_predef_name_for_layer_" match as well, and a null name gives
		// false.
		if (psName != null && string.Compare(psName, "_PREDEF_NAME_FOR_LAYER_", StringComparison.OrdinalIgnoreCase) == 0)
		{
			result = true;
		}
		return result;
	}

	[return: MarshalAs(UnmanagedType.U1)]
	private bool IsDispNameProperty(string psName)
	{
		bool result = false;
		if (psName != null && string.Compare(psName, "_PREDEF_NAME_FOR_TYPE_DISP_NAME_", StringComparison.OrdinalIgnoreCase) == 0)
		{
			result = true;
		}
		return result;
	}
}

public partial class CAssetsCollection : IIcAssetsCollection
{
	public bool m_fCanModify;

	public List<CTagObject> m_pTagList;

	public virtual int Count
	{
		get
		{
			// A null list counts as empty.
			int result = 0;
			List<CTagObject> pTagList = m_pTagList;
			if (pTagList != null)
			{
				result = pTagList.Count;
			}
			return result;
		}
	}

	public virtual int LowBound
	{
		get
		{
			// Indices start at zero, the same as the List index the indexer uses.
			return 0;
		}
	}

	public virtual IIcTagObject this[int Ind]
	{
		get
		{
			IIcTagObject result = null;
			List<CTagObject> pTagList;
			if ((pTagList = m_pTagList) != null)
			{
				int count = pTagList.Count;
				// An out-of-range index or a missing list returns null instead of throwing: with 3
				// tags, both index 3 and index -1 return null.
				if (Ind >= 0 && Ind < count)
				{
					result = m_pTagList[Ind];
				}
			}
			return result;
		}
	}

	public virtual bool CanModifyDrawing
	{
		[return: MarshalAs(UnmanagedType.U1)]
		get
		{
			// Unlike CTagObject.CanModifyDrawing, this property returns the stored flag.
			return m_fCanModify;
		}
	}
}
