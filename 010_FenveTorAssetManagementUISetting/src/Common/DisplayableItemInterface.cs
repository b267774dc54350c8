/*
 * Shape of a displayable item: display text, an id of a given type, a description and a state of
 * empty, missing or normal.
 */
namespace FenveTor.AssetManagement.UI.Settings.Common
{
    public enum DisplayableItemState
    {
        Empty,
        Missing,
        Normal
    }

    public interface DisplayableItem<IdT>
    {
        string Text { get; }

        IdT Id { get; }

        string Description { get; }

        DisplayableItemState State { get; }

        string ToString();
    }
}
