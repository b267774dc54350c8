/*
 * Wraps a COM tag collection as an IAutoCadAssetCollection by building one AutoCadObject wrapper
 * per tag at construction. Count and the indexer read that cached list, and the collection reports
 * that the drawing cannot be modified. Disposal disposes each wrapper, then fully releases the COM
 * collection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

using FenveTor.InnoCielo.Interop.ICTagExtractor;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  internal class StandaloneAutoCadObjectCollection : IAutoCadAssetCollection
  {
    private readonly IIcTagCollection theCollection;

    // List of wrappers in this class.
    private readonly List<AutoCadObject> tags;

    private bool Disposed
    {
      get;
      set;
    }

    public StandaloneAutoCadObjectCollection(IIcTagCollection baseCollection)
    {
      if (baseCollection == null)
      {
        throw new ArgumentNullException("baseCollection");
      }

      theCollection = baseCollection;

      tags = new List<AutoCadObject>(theCollection.Count);
      // Enumerates instead of indexing, so the collection's own enumeration order decides each
      // wrapper's zero-based position in the list.
      foreach (IIcTag tag in theCollection)
      {
        tags.Add(new AutoCadObject(tag));
      }
    }

    #region IDisposable
    void IDisposable.Dispose()
    {
      Dispose(true);
      GC.SuppressFinalize(this);
    }

    private void Dispose(bool disposing)
    {
      if (!Disposed)
      {
        if (disposing)
        {
          if (theCollection != null)
          {
            foreach (var tag in tags)
            {
              ((IDisposable)tag).Dispose();
            }

            tags.Clear();
            // Release is attempted only on a COM object; the loop repeats until the wrapper's
            // reference count reaches zero.
            if (theCollection.GetType().IsCOMObject)
            {
              while (Marshal.ReleaseComObject(theCollection) > 0)
              {
              }
            }
          }
        }
        Disposed = true;
      }
    }
    #endregion

    #region IAutoCadAssetCollection
    bool IAutoCadAssetCollection.CanModifyDrawing
    {
      // Fixed at false, whatever the underlying tag collection holds.
      get { return false; }
    }

    int IAutoCadAssetCollection.Count
    {
      get { return tags.Count; }
    }

    IAutoCadAsset IAutoCadAssetCollection.this[int index]
    {
      get { return tags[index]; }
    }
    #endregion
  }
}
