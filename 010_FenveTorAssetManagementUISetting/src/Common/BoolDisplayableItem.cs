using System;

using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.UI.Settings.Common
{
    /// <summary>
    /// Bool min displayable item.
    /// </summary>
    public class BoolDisplayableItem : DisplayableItem<bool?>
    {

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Text"/>
        /// </summary>
        public string Text { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Id"/>
        /// </summary>
        public bool? Id { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Description"/>
        /// </summary>
        public string Description { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.State"/>
        /// </summary>
        public DisplayableItemState State { get; private set; }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id"></param>
        public BoolDisplayableItem(bool? id)
        {
            this.Id = id;
            if (!id.HasValue)
            {
                // A null id gives the Empty entry, with null Text and null Description.
                this.State = DisplayableItemState.Empty;
                this.Text = null;
            }
            else
            {
                // A value given without a display name is marked Missing. Its text is built from
                // the id and the shared missing-item description.
                this.State = DisplayableItemState.Missing;
                this.Description = AssetManagement_UI_Settings.DisplayableItem_MissingItemDescription;
                this.Text = String.Format(AssetManagement_UI_Settings.DisplayableItem_MissingItemText, id.ToString(), this.Description);
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="displayName"></param>
        public BoolDisplayableItem(bool? id, string displayName)
        {
            this.Id = id;
            this.State = DisplayableItemState.Normal;
            this.Description = displayName;
            this.Text = displayName;
        }

        /// <summary>
        /// Text.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return this.Text ?? String.Empty; // Mono needs a text to show the empty entry
        }

        /// <summary>
        /// Inplicit sorting by ID.
        /// </summary>
        /// <remarks>ASC. Empty is top. Missing item is next of empty.</remarks>
        public static int ComparisionById(DisplayableItem<bool?> p1, DisplayableItem<bool?> p2)
        {
            // Items in different states order by the underlying value of DisplayableItemState. Ids
            // are compared only within one state.
            if (p1.State != p2.State)
            {
                //Empty or Missing sort are on the top.
                return p1.State.CompareTo(p2.State);
            }
            else if (p1.Id == null)
            {
                // When p1 has no id, the pair counts as equal whatever p2 holds.
                return 0;
            }
            else
            {
                // false sorts before true, and equal values give 0.
                if (p1.Id != p2.Id)
                {
                    //False is previous to True.
                    if (p1.Id == true) return 1;
                    return -1;
                }
                return 0;
            }
        }

        /// <summary>
        /// Inplicit sorting by displable text.
        /// </summary>
        /// <remarks>ASC. Empty is top. Missing item is next of empty.</remarks>
        public static int ComparisionByText(DisplayableItem<bool?> p1, DisplayableItem<bool?> p2)
        {
            if (p1.State != p2.State)
            {
                //Empty or Missing sort are on the top.
                return p1.State.CompareTo(p2.State);
            }
            else
            {
                // String.CompareTo is culture-sensitive, so the text order follows the current
                // culture.
                return String.Compare(p1.Text, p2.Text);
            }
        }
    }

}
