/*
 * Indexed, disposable list of AutoCAD assets that also reports whether the drawing can be
 * modified.
 */
using System;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  public interface IAutoCadAssetCollection : IDisposable
  {
    bool CanModifyDrawing { get; }
    int Count { get; }
    IAutoCadAsset this[int index] { get; }
  }
}
