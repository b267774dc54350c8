using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.IO;
using System.Windows.Forms;

using AMStationEx;
using FenveTor.AssetManagement.Common;
using FenveTor.AssetManagement.UI.AutoCadTagSync;

internal partial class AssetDialogModule
{
	// The name of the tag objects' layer property (CTagObject.IsLayerProperty).
	private const string LayerPropertyName = "_PREDEF_NAME_FOR_LAYER_";

	// Shows the tag sync form for the drawing and its tags: the form's GCHandle is kept in the dialog's
	// state, and its closing is reported back through OnDialogClosed.
	internal unsafe static void ShowTagSyncForm(CAssetDialogImpl* s, char* pwcFileName, CTagStorageBase* pcTagStorage)
	{
		CloseTagSyncForm(s);
		CAssetsRoot assetsRoot = new CAssetsRoot(s, pcTagStorage);
		AutoCadTagSyncPresenter presenter = AutoCadTagSyncPresenter.CreateStandaloneInstance(new string(pwcFileName), new DocumentExplorer(assetsRoot, LayerPropertyName));
		AutoCadTagSyncForm form = new AutoCadTagSyncForm(presenter);
		form.FormClosed += new CFormClosedEventHandler(s).FormClosedHandlerProc;
		s->m_hForm = ((IntPtr)GCHandle.Alloc(form)).ToPointer();
		form.Show(new WindowWrapper((IntPtr)s->m_hMain));
	}

	// Reports an exception to the user in a message box over the main window.
	internal unsafe static void ReportException(CAssetDialogImpl* s, HWND__* hMain, Exception ex)
	{
		fixed (char* text = ExceptionMessageBuilder.GetMessageWithInner(ex), caption = "AMStationEx")
		{
			MessageBoxW(hMain, text, caption, 0x10);
		}
	}

	// The form has closed: its handle is released.
	internal unsafe static void ReleaseTagSyncForm(CAssetDialogImpl* s)
	{
		FreeHandleSlot(&s->m_csEMan, &s->m_hForm);
	}

	// Frees the GCHandle kept in the slot, if any, and clears the slot.
	internal unsafe static void FreeHandleSlot(CManagStrBase* p0, void** slot)
	{
		if (*slot != null)
		{
			GCHandle.FromIntPtr((IntPtr)(*slot)).Free();
			*slot = null;
		}
	}
}

public partial class AssemblyResolver
{
	// Loads the suite's assemblies ("FenveTor.*") from the plug-in's folder.
	public Assembly ResolveHandler(object sender, ResolveEventArgs args)
	{
		string name = new AssemblyName(args.Name).Name;
		string file = Path.Combine(m_szPath, name + ".dll");
		if (!name.StartsWith(m_szMask, StringComparison.OrdinalIgnoreCase) || !File.Exists(file))
		{
			return null;
		}
		return Assembly.LoadFrom(file);
	}
}
