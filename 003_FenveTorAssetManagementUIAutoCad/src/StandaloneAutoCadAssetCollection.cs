/*
 * Wraps a COM asset collection from the tag extractor as an IAutoCadAssetCollection. The
 * constructor builds one AutoCadAsset wrapper per item up front, so Count and the indexer read
 * that cached list, while CanModifyDrawing is read live from the underlying collection. Disposal
 * disposes each wrapper first, then releases the COM collection fully.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

using FenveTor.InnoCielo.Interop.ICTagExtractor;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  internal class StandaloneAutoCadAssetCollection : IAutoCadAssetCollection
  {
    private readonly IIcAssetsCollection theCollection;

    // List of wrappers in this class.
    private readonly List<AutoCadAsset> assets;

    /// <summary>
    /// Passed unchanged to every AutoCadAsset wrapper; null when the caller gives none.
    /// </summary>
    private readonly string layerPropertyName;
    private bool Disposed
    {
      get;
      set;
    }

    public StandaloneAutoCadAssetCollection(IIcAssetsCollection baseCollection, string layerPropertyName = null)
    {
      if (baseCollection == null)
      {
        throw new ArgumentNullException("baseCollection");
      }

      this.layerPropertyName = layerPropertyName;

      theCollection = baseCollection;

      assets = new List<AutoCadAsset>(theCollection.Count);
      // The underlying collection need not start at zero: items run from LowBound for Count
      // entries, so with LowBound 1 and Count 3 the indices read are 1, 2 and 3, stored at list
      // positions 0 to 2.
      for (var index = theCollection.LowBound; index < (theCollection.Count + theCollection.LowBound); ++index)
      {
        assets.Add(new AutoCadAsset(theCollection[index], this.layerPropertyName));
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
            foreach (var asset in assets)
            {
              ((IDisposable)asset).Dispose();
            }

            assets.Clear();
            // Marshal release is attempted only on a real COM object, and it repeats until the
            // reference count reaches zero.
            if (theCollection.GetType().IsCOMObject)
            {
              while (Marshal.ReleaseComObject(theCollection) > 0)
              {
              }
            }
          }
        }
        // Set whether or not disposing is true, so any later Dispose call does nothing.
        Disposed = true;
      }
    }
    #endregion

    #region IAutoCadAssetCollection
    bool IAutoCadAssetCollection.CanModifyDrawing
    {
      get { return theCollection.CanModifyDrawing; }
    }

    int IAutoCadAssetCollection.Count
    {
      get { return assets.Count; }
    }

    /// <summary>
    /// The index is zero-based into the cached list, whatever the underlying LowBound is.
    /// </summary>
    IAutoCadAsset IAutoCadAssetCollection.this[int index]
    {
      get { return assets[index]; }
    }
    #endregion
  }
}
