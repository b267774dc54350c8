using System;
using System.Runtime.InteropServices;

// The plug-in's native structures, as its managed half sees them.

public struct HWND__
{
	public int unused;
}

// The native side's managed-string helper; the managed half only passes its address along.
public struct CManagStrBase
{
	public IntPtr m_pData;
}

public struct CAssetDlgBase
{
	public IntPtr m_pVTable;
}

// One tagged object of the open drawing, filled by the native side; strings are UTF-16, zero-ended.
public unsafe struct CTagEntryBase
{
	public long m_i64ObjID;
	public char* m_pwcTagPropName;
	public char* m_pwcTagValue;
	public char* m_pwcTagType;
	public char* m_pwcCoordinateX;
	public char* m_pwcCoordinateY;
	public char* m_pwcLayerName;
	public char* m_pwcTypeDispName;
}

// The tagged objects of the open drawing.
public unsafe struct CTagStorageBase
{
	public int m_nCount;
	public int m_fCanModify;
	public CTagEntryBase* m_pEntries;
}

// The dialog's native state. The form's GCHandle sits at byte 56 (CloseTagSyncForm reads it there).
[StructLayout(LayoutKind.Explicit, Size = 64)]
public unsafe struct CAssetDialogImpl
{
	[FieldOffset(0)] public CAssetDlgBase m_base;
	[FieldOffset(8)] public HWND__* m_hMain;
	[FieldOffset(16)] public CManagStrBase m_csEMan;
	[FieldOffset(24)] public char* m_pwcPath;
	[FieldOffset(32)] public void* m_hResHandl;
	[FieldOffset(40)] public void* m_hResHandlRef;
	[FieldOffset(48)] public CTagStorageBase* m_pTagStorage;
	[FieldOffset(56)] public void* m_hForm;
}
