// Stand-in for the CAD tag extractor COM component (not the real product). It opens a drawing file
// (the plain format of Drawing.cs) and hands back its tagged objects; a tag or attribute written to an
// object is saved to the file at once. Zoom and hotspot updates are CAD program calls: only recorded
// (CadCalls). The component's own licensing is not part of the stand-in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  [ProgId("ICTagExtractor.IcTagExtractor")]
  public class IcTagExtractorClass : IcTagExtractor, IIcAcadAssets
  {
    Drawing drawing;

    public ictResultCode Open(string path)
    {
      if (!File.Exists(path))
      {
        return ictResultCode.ictResult_CannotOpenFile;
      }
      try
      {
        drawing = Drawing.Load(path);
        return ictResultCode.ictResult_Ok;
      }
      catch (FormatException)
      {
        return ictResultCode.ictResult_NotAMdocument;
      }
    }

    public IIcTagCollection get_TagCollection(ref ictResultCode resultCode)
    {
      var objects = Tagged(ref resultCode);
      if (objects != null && objects.Count == 0)
      {
        resultCode = ictResultCode.ictResult_ObjNotFound;
      }
      return new TagObjects(objects ?? new List<TagObject>());
    }

    public ictResultCode CreateHotSpotList()
    {
      return UpdateHotspots();
    }

    public bool CanModifyDrawing => drawing != null && !drawing.IsReadOnly;

    public IIcAssetsCollection get_AssetsCollection(ref ictResultCode ResCode)
    {
      var objects = Tagged(ref ResCode);
      return objects == null ? null : new TagObjects(objects);
    }

    public ictResultCode UpdateHotspots()
    {
      if (drawing == null)
      {
        return ictResultCode.ictResult_FileNotOpened;
      }
      CadCalls.Record("UpdateHotspots " + Path.GetFileName(drawing.Path));
      return ictResultCode.ictResult_Ok;
    }

    List<TagObject> Tagged(ref ictResultCode resultCode)
    {
      resultCode = drawing == null ? ictResultCode.ictResult_FileNotOpened : ictResultCode.ictResult_Ok;
      return drawing?.TaggedObjects.Select(o => new TagObject(o)).ToList();
    }

    /// <summary>The tagged objects, from index 1.</summary>
    class TagObjects : IIcAssetsCollection, IIcTagCollection
    {
      readonly List<TagObject> objects;

      public TagObjects(List<TagObject> objects) { this.objects = objects; }

      public IEnumerator GetEnumerator() => objects.GetEnumerator();
      public bool CanModifyDrawing => objects.Count > 0 && objects[0].CanModifyDrawing;
      public int Count => objects.Count;
      public int LowBound => 1;
      public IIcTagObject this[int index] => objects[index - LowBound];
      IIcTag IIcTagCollection.this[int index] => objects[index - LowBound];
    }

    class TagObject : IIcTagObject, IIcTag
    {
      readonly DrawingObject item;

      public TagObject(DrawingObject item) { this.item = item; }

      public string Tag
      {
        get { return item.Tag; }
        set { SetPropertyValue(Drawing.TagAttribute, value); }
      }

      public string TagType => item.Block;
      public bool CanModifyDrawing => !item.Drawing.IsReadOnly;
      public string CoordinateX => item.X;
      public string CoordinateY => item.Y;

      public bool get_IsPropertyExist(string Name) => GetPropertyValue(Name) != null;

      public object GetPropertyValue(string Name)
      {
        return item.Attributes.TryGetValue(Name, out var value) ? value
          : string.Equals(Name, "Layer", StringComparison.OrdinalIgnoreCase) ? item.Layer
          : string.Equals(Name, "Handle", StringComparison.OrdinalIgnoreCase) ? item.Handle : null;
      }

      public void SetPropertyValue(string Name, object value)
      {
        if (!CanModifyDrawing)
        {
          throw new COMException("The drawing " + item.Drawing.Path + " is read-only.");
        }
        item.Attributes[Name] = Convert.ToString(value);
        item.Drawing.Save();
      }

      public void Zoom()
      {
        CadCalls.Record("Zoom " + Path.GetFileName(item.Drawing.Path) + " " + item.Handle);
      }
    }
  }
}
