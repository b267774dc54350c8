/*
 * Declares a drawing asset's contract: named property access, a tag, string coordinates, a layer,
 * and zooming.
 */
namespace FenveTor.AssetManagement.UI.AutoCadTagSync
{
  public interface IAutoCadAsset
  {
    object this[string name] { get; set; }
    /// <summary>
    /// Unlike TrySetPropertyValue, this returns an object rather than a success flag.
    /// </summary>
    object TryGetPropertyValue(string name);
    bool TrySetPropertyValue(string name, object value);
    string TagValue { get; set; }
    string TagType { get; }
    string X { get; }
    string Y { get; }
    string Layer { get; }

    bool CanModifyDrawing { get;  }
    bool IsPropertyExist(string name);
    void Zoom();
  }
}
