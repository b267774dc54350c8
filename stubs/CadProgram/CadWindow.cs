// Stand-in for the CAD program (not the real product): a short example of its part in the tag sync.
// Its main window opens a drawing (the file format of stubs/ICTagExtractor/Drawing.cs), puts the
// drawing's tagged objects into the plug-in's native tag storage, and calls the plug-in's managed half
// (AMStationEx's AssetDialogModule) as the native plug-in does: InitDialog and ShowDialog when the
// window is shown, CloseDialog when it closes.  Usage: CadProgram <drawing> | CadProgram --standalone <drawing>
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FenveTor.InnoCielo.Interop.ICTagExtractor;

namespace CadProgram
{
  public unsafe class CadWindow : Form
  {
    readonly string drawingPath;
    readonly List<IntPtr> memory = new List<IntPtr>();
    CAssetDialogImpl* dialog;

    public CadWindow(string drawingPath)
    {
      this.drawingPath = Path.GetFullPath(drawingPath);
      Text = "CAD - " + Path.GetFileName(drawingPath);
      Size = new System.Drawing.Size(1024, 768);
      StartPosition = FormStartPosition.CenterScreen;
    }

    protected override void OnShown(EventArgs e)
    {
      base.OnShown(e);
      var drawing = Drawing.Load(drawingPath);
      var tagged = drawing.TaggedObjects.ToList();
      var storage = (CTagStorageBase*)Alloc(sizeof(CTagStorageBase));
      storage->m_nCount = tagged.Count;
      storage->m_fCanModify = drawing.IsReadOnly ? 0 : 1;
      storage->m_pEntries = (CTagEntryBase*)Alloc(sizeof(CTagEntryBase) * Math.Max(1, tagged.Count));
      for (var i = 0; i < tagged.Count; i++)
      {
        var entry = storage->m_pEntries + i;
        entry->m_i64ObjID = Convert.ToInt64(tagged[i].Handle, 16);
        entry->m_pwcTagPropName = Chars(Drawing.TagAttribute);
        entry->m_pwcTagValue = Chars(tagged[i].Tag);
        entry->m_pwcTagType = Chars(tagged[i].Block);
        entry->m_pwcCoordinateX = Chars(tagged[i].X);
        entry->m_pwcCoordinateY = Chars(tagged[i].Y);
        entry->m_pwcLayerName = Chars(tagged[i].Layer);
        entry->m_pwcTypeDispName = Chars(tagged[i].Block);
      }
      dialog = (CAssetDialogImpl*)Alloc(sizeof(CAssetDialogImpl));
      Plugin<InitDialogCall>("InitDialog")(dialog, (HWND__*)Handle, Chars(typeof(CAssetDialogImpl).Assembly.Location));
      Plugin<ShowDialogCall>("ShowDialog")(dialog, Chars(drawingPath), storage);
    }

    protected override void OnFormClosed(FormClosedEventArgs e)
    {
      if (dialog != null)
      {
        Plugin<CloseDialogCall>("CloseDialog")(dialog);
      }
      memory.ForEach(Marshal.FreeHGlobal);
      memory.Clear();
      base.OnFormClosed(e);
    }

    /// <summary>Zeroed native memory, freed when the window closes.</summary>
    void* Alloc(int size)
    {
      var block = Marshal.AllocHGlobal(size);
      Marshal.Copy(new byte[size], 0, block, size);
      memory.Add(block);
      return (void*)block;
    }

    char* Chars(string text)
    {
      var block = Marshal.StringToHGlobalUni(text ?? string.Empty);
      memory.Add(block);
      return (char*)block;
    }

    delegate void InitDialogCall(CAssetDialogImpl* s, HWND__* hMain, char* pwcPath);
    delegate void ShowDialogCall(CAssetDialogImpl* s, char* pwcFileName, CTagStorageBase* pcTagStorage);
    delegate void CloseDialogCall(CAssetDialogImpl* s);

    /// <summary>A method of the plug-in's AssetDialogModule, which its native half calls from inside the plug-in.</summary>
    static T Plugin<T>(string method) where T : class
    {
      var module = typeof(CAssetDialogImpl).Assembly.GetType("AssetDialogModule", true);
      return (T)(object)Delegate.CreateDelegate(typeof(T), module.GetMethod(method, BindingFlags.NonPublic | BindingFlags.Static));
    }
  }

  static class Program
  {
    /// <summary>CadProgram drawing: the window, and its plug-in's dialog. CadProgram --standalone drawing: the
    /// dialog alone, as the standalone plug-in interface opens it over the drawing file.</summary>
    [STAThread]
    static void Main(string[] args)
    {
      if (args[0] != "--standalone")
      {
        Application.Run(new CadWindow(args[0]));
        return;
      }
      try
      {
        using (IDisposable synchronizer = new FenveTor.AssetManagement.UI.AutoCadTagSync.StandaloneAutoCadTagSynchronizer(Path.GetFullPath(args[1]), null))
        {
          ((FenveTor.AssetManagement.UI.AutoCadTagSync.StandaloneAutoCadTagSynchronizer)synchronizer).ShowDialog(null);
        }
      }
      catch (FenveTor.AssetManagement.Common.AssetManagementException ex)
      {
        // As the plug-in reports an error (AssetDialogModule.ReportException): the message and its inner ones.
        MessageBox.Show(FenveTor.AssetManagement.Common.ExceptionMessageBuilder.GetMessageWithInner(ex), "CAD", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }
  }
}
