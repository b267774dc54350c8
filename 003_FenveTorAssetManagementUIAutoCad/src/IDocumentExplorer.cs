/*
 * Gives access to a drawing's asset collection, its modify permission and hotspot updates.
 */
using System;

namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  public interface IDocumentExplorer : IDisposable
  {
    bool CanModifyDrawing { get; }
    IAutoCadAssetCollection GetAssetCollection();
    void UpdateHotspots();
  }
}
