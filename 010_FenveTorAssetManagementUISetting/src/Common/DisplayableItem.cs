/*
 * Wraps setting identifiers into list entries that carry a display text, a description and a state
 * of Empty, Missing or Normal, so a combo box can still show a current value that is absent from
 * the loaded choices. StringDisplayableItem and MeridianObjectIdDisplayableItem<IdT> choose the
 * state by constructor. An id alone gives Empty when null and Missing otherwise. An id with a name
 * gives a named item, and the Meridian variant first rejects ids that
 * MeridianObjectId.IsNullOrEmpty flags. DisplayableItemFactory picks the concrete class from the
 * exact type of IdT, so generic callers can build items without naming a class. The static
 * comparison methods order items by state first, then by Id or by Text.
 */
using System;

using FenveTor.AssetManagement.Settings.Common;

namespace FenveTor.AssetManagement.UI.Settings.Common
{
    /// <summary>
    /// String type displayable item.
    /// </summary>
    public class StringDisplayableItem : DisplayableItem<string>
    {

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Text"/>
        /// </summary>
        public string Text { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Id"/>
        /// </summary>
        public string Id { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Description"/>
        /// </summary>
        public string Description { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.State"/>
        /// </summary>
        public DisplayableItemState State { get; private set; }

        /// <summary>
        /// Construcotr.
        /// </summary>
        /// <param name="id"></param>
        public StringDisplayableItem(string id)
        {
            this.Id = id;
            // A null id is the blank entry and gets neither Text nor Description. Any other id
            // given without a display name is treated as a value not found among the offered
            // choices and gets the Missing state.
            if (id == null)
            {
                this.State = DisplayableItemState.Empty;
                this.Text = null;
            }
            else
            {
                this.State = DisplayableItemState.Missing;
                this.Description = AssetManagement_UI_Settings.DisplayableItem_MissingItemDescription;
                // The shared missing-item template receives the raw id and the missing
                // description. For example, id "abc" passes "abc" as the first argument and the
                // description as the second.
                this.Text = String.Format(AssetManagement_UI_Settings.DisplayableItem_MissingItemText, id.ToString(), this.Description);
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="displayName"></param>
        public StringDisplayableItem(string id, string displayName)
        {
            // This constructor sets Normal even when the id is null, and uses the display name for
            // both Text and Description.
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
        /// Inplicit sorting by MeridianID.
        /// </summary>
        /// <remarks>ASC. Empty is top. Missing item is next of empty.</remarks>
        public static int ComparisionById(DisplayableItem<string> p1, DisplayableItem<string> p2)
        {
            // State is compared first through the enum's CompareTo, so items in different states
            // are ordered by DisplayableItemState's underlying values before any Id is looked at.
            if (p1.State != p2.State)
            {
                //Empty or Missing sort are on the top.
                return p1.State.CompareTo(p2.State);
            }
            else if (p1.Id == null)
            {
                // This branch is reached only with equal states. A null p1.Id makes the pair
                // compare equal whatever p2.Id holds. That covers two Empty items and also a
                // Normal item built with a null id.
                return 0;
            }
            else
            {
                // string.CompareTo uses the current culture. A null p2.Id sorts before p1, so the
                // result is 1.
                return p1.Id.CompareTo(p2.Id);
            }
        }

        /// <summary>
        /// Inplicit sorting by displable text.
        /// </summary>
        /// <remarks>ASC. Empty is top. Missing item is next of empty.</remarks>
        public static int ComparisionByText(DisplayableItem<string> p1, DisplayableItem<string> p2)
        {
            // Same state-first rule as ComparisionById, so the two sort orders differ only within
            // a state.
            if (p1.State != p2.State)
            {
                //Empty or Missing sort are on the top.
                return p1.State.CompareTo(p2.State);
            }
            else
            {
                // String.Compare treats null as less than any string and two nulls as equal, so
                // Empty items, whose Text is null, compare equal among themselves. The comparison
                // is culture-sensitive.
                return String.Compare(p1.Text, p2.Text);
            }
        }
    }

    /// <summary>
    /// Factory class for generation of displayable items.
    /// </summary>
    class DisplayableItemFactory
    {
        /// <summary>
        /// Creates displayable item according displayable object Id type.
        /// </summary>
        /// <typeparam name="IdT">Type of Id.</typeparam>
        /// <param name="id">Id.</param>
        /// <returns></returns>
        public static DisplayableItem<IdT> Create<IdT>(IdT id)
        {
            // Dispatch tests the exact type of IdT rather than assignability. A subclass of a
            // listed id type, or any unlisted type, ends in the null return.
            if (typeof(IdT) == typeof(MeridianPropertyId))
            {
                // The detour through object is needed because the compiler cannot convert the
                // concrete item type straight to DisplayableItem<IdT>. At run time the cast
                // succeeds because the branch has already matched IdT.
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianPropertyId>(id as MeridianPropertyId));
            }
            else if (typeof(IdT) == typeof(MeridianPropertyDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianPropertyDisplayId>(id as MeridianPropertyDisplayId));
            }
            else if (typeof(IdT) == typeof(MeridianDocumentTypeId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>(id as MeridianDocumentTypeId));
            }
            else if (typeof(IdT) == typeof(MeridianDocumentTypeDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeDisplayId>(id as MeridianDocumentTypeDisplayId));
            }
            else if (typeof(IdT) == typeof(MeridianNavigationViewId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianNavigationViewId>(id as MeridianNavigationViewId));
            }
            else if (typeof(IdT) == typeof(MeridianNavigationViewDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianNavigationViewDisplayId>(id as MeridianNavigationViewDisplayId));
            }
            else if (typeof(IdT) == typeof(MeridianReferenceTypeId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeId>(id as MeridianReferenceTypeId));
            }
            else if (typeof(IdT) == typeof(MeridianReferenceTypeDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeDisplayId>(id as MeridianReferenceTypeDisplayId));
            }
            else if (typeof(IdT) == typeof(string))
            {
                // For string, a null id gives an Empty item, and any other value, including an
                // empty string, gives a Missing item.
                return (DisplayableItem<IdT>)(object)(new StringDisplayableItem(id as string));
            }
            else if (typeof(IdT) == typeof(bool?))
            {
                // The as bool? conversion yields null for a null value, which makes the bool item
                // Empty. A true or false id gives Missing.
                return (DisplayableItem<IdT>)(object)(new BoolDisplayableItem(id as bool?));
            }
            else
            {
                // Unsupported id types return null, so callers must check the result before use.
                return null;
            }
        }

        /// <summary>
        /// Creates an instance of the corresponding DisplayableItem type.
        /// </summary>
        /// <param name="id">Id.</param>
        /// <param name="description">Description of Id.</param>
        /// <typeparam name="IdT">Type of Id.</typeparam>
        public static DisplayableItem<IdT> Create<IdT>(IdT id, string description)
        {
            // Mirrors the one-argument Create but passes the description, so the string and bool
            // branches yield Normal items. The Meridian branches throw ArgumentNullException for
            // ids that IsNullOrEmpty rejects.
            if (typeof(IdT) == typeof(MeridianPropertyId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianPropertyId>(id as MeridianPropertyId, description));
            }
            else if (typeof(IdT) == typeof(MeridianPropertyDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianPropertyDisplayId>(id as MeridianPropertyDisplayId, description));
            }
            else if (typeof(IdT) == typeof(MeridianDocumentTypeId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>(id as MeridianDocumentTypeId, description));
            }
            else if (typeof(IdT) == typeof(MeridianDocumentTypeDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeDisplayId>(id as MeridianDocumentTypeDisplayId, description));
            }
            else if (typeof(IdT) == typeof(MeridianNavigationViewId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianNavigationViewId>(id as MeridianNavigationViewId, description));
            }
            else if (typeof(IdT) == typeof(MeridianNavigationViewDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianNavigationViewDisplayId>(id as MeridianNavigationViewDisplayId, description));
            }
            else if (typeof(IdT) == typeof(MeridianReferenceTypeId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeId>(id as MeridianReferenceTypeId, description));
            }
            else if (typeof(IdT) == typeof(MeridianReferenceTypeDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeDisplayId>(id as MeridianReferenceTypeDisplayId, description));
            }
            else if (typeof(IdT) == typeof(string))
            {
                return (DisplayableItem<IdT>)(object)(new StringDisplayableItem(id as string, description));
            }
            else if (typeof(IdT) == typeof(bool?))
            {
                // Here a null bool? still yields a Normal item carrying the description, unlike
                // the one-argument path, which gives Empty.
                return (DisplayableItem<IdT>)(object)(new BoolDisplayableItem(id as bool?, description));
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Creates an empty instance of the DisplayableItem.
        /// </summary>
        /// <typeparam name="IdT">Type of Id.</typeparam>
        public static DisplayableItem<IdT> CreateEmpty<IdT>()
        {
            // Each branch passes a typed null to the one-argument constructor, so every supported
            // type returns an Empty item. The typed null also makes overload resolution pick that
            // constructor.
            if (typeof(IdT) == typeof(MeridianPropertyId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianPropertyId>(null as MeridianPropertyId));
            }
            else if (typeof(IdT) == typeof(MeridianPropertyDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianPropertyDisplayId>(null as MeridianPropertyDisplayId));
            }
            else if (typeof(IdT) == typeof(MeridianDocumentTypeId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeId>(null as MeridianDocumentTypeId));
            }
            else if (typeof(IdT) == typeof(MeridianDocumentTypeDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianDocumentTypeDisplayId>(null as MeridianDocumentTypeDisplayId));
            }
            else if (typeof(IdT) == typeof(MeridianNavigationViewId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianNavigationViewId>(null as MeridianNavigationViewId));
            }
            else if (typeof(IdT) == typeof(MeridianNavigationViewDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianNavigationViewDisplayId>(null as MeridianNavigationViewDisplayId));
            }
            else if (typeof(IdT) == typeof(MeridianReferenceTypeId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeId>(null as MeridianReferenceTypeId));
            }
            else if (typeof(IdT) == typeof(MeridianReferenceTypeDisplayId))
            {
                return (DisplayableItem<IdT>)(object)(new MeridianObjectIdDisplayableItem<MeridianReferenceTypeDisplayId>(null as MeridianReferenceTypeDisplayId));
            }
            else if (typeof(IdT) == typeof(string))
            {
                return (DisplayableItem<IdT>)(object)(new StringDisplayableItem((null as string)));
            }
            else if (typeof(IdT) == typeof(bool?))
            {
                return (DisplayableItem<IdT>)(object)(new BoolDisplayableItem(null as bool?));
            }
            else
            {
                // Unsupported id types return null here too, as in both Create overloads.
                return null;
            }
        }
    }

    /// <summary>
    /// Displayable item of MeridianObjectId.
    /// </summary>
    public class MeridianObjectIdDisplayableItem<IdT> : DisplayableItem<IdT>
        where IdT : MeridianObjectId
    {

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Text"/>
        /// </summary>
        public string Text { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Id"/>
        /// </summary>
        public IdT Id { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.Description"/>
        /// </summary>
        public string Description { get; private set; }

        /// <summary>
        /// <see cref="DisplayableItem{IdT}.State"/>
        /// </summary>
        public DisplayableItemState State { get; private set; }

        /// <summary>
        /// Picks the resource label for the missing-item description from IdT. The Id and DisplayId
        /// types of one kind share a label, and any other MeridianObjectId subtype falls back to
        /// the common label.
        /// </summary>
        private static string ObjectType
        {
            get
            {
                if (typeof(IdT) == typeof(MeridianPropertyId) || typeof(IdT) == typeof(MeridianPropertyDisplayId))
                {
                    return AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_ObjectType_Property;
                }
                else if (typeof(IdT) == typeof(MeridianDocumentTypeId) || typeof(IdT) == typeof(MeridianDocumentTypeDisplayId))
                {
                    return AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_ObjectType_DocumentType;
                }
                else if (typeof(IdT) == typeof(MeridianNavigationViewId) || typeof(IdT) == typeof(MeridianNavigationViewDisplayId))
                {
                    return AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_ObjectType_NavigationVew;
                }
                else if (typeof(IdT) == typeof(MeridianReferenceTypeId) || typeof(IdT) == typeof(MeridianReferenceTypeDisplayId))
                {
                    return AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_ObjectType_ReferenceType;
                }
                else
                {
                    return AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_ObjectType_Common;
                }
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id"></param>
        public MeridianObjectIdDisplayableItem(IdT id)
        {
            this.Id = id;
            // Same split as the string item: null is the blank entry, and any other id given
            // without a name is Missing.
            if (id == null)
            {
                this.State = DisplayableItemState.Empty;
                this.Text = null;
            }
            else
            {
                this.State = DisplayableItemState.Missing;
                // The object-kind label is embedded into the Meridian missing-item template, so a
                // missing document type and a missing property read differently.
                this.Description = String.Format(AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_MissingItemDescription, MeridianObjectIdDisplayableItem<IdT>.ObjectType);
                // A readable id shows its string form as the first argument. An unreadable id
                // shows the description in its place, so the template then receives the
                // description twice.
                this.Text = String.Format(AssetManagement_UI_Settings.DisplayableItem_MissingItemText, id.Readable ? id.ToString() : this.Description, this.Description);
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="description"></param>
        /// <exception cref="System.ArgumentNullException"></exception>
        public MeridianObjectIdDisplayableItem(IdT id, string description)
        {
            // MeridianObjectId.IsNullOrEmpty takes the id through its conversion to string. A null id, or
            // one whose string form is empty, throws.
            if (MeridianObjectId.IsNullOrEmpty(id))
            {
                throw new ArgumentNullException("id", "MeridianObjectID is required.");
            }
            this.Id = id;
            this.State = id == null || MeridianObjectId.IsNullOrEmpty(id) ? DisplayableItemState.Empty : DisplayableItemState.Normal;
            // Description is never null afterwards: a null or empty description becomes
            // String.Empty.
            this.Description = String.IsNullOrEmpty(description) ? String.Empty : description;
            // When the description equals the id's text, Text shows that text once instead of
            // formatting both. Both branches give the same string here.
            if (description == id.ToString())
            {
                this.Text = id.Readable ? id.ToString() : description;
            }
            else
            {
                // Otherwise the readable part goes first. A readable id "P1" with description
                // "Width" passes "P1" then "Width", while an unreadable id passes "Width" then its
                // own string form.
                this.Text = String.Format(AssetManagement_UI_Settings.DisplayableItem_MeridianObjectId_Text, id.Readable ? id.ToString() : description, id.Readable ? description : id.ToString());
            }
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
        /// Inplicit sorting by MeridianID.
        /// </summary>
        /// <remarks>ASC. Empty is top. Missing item is next of empty.</remarks>
        public static int ComparisionById(DisplayableItem<IdT> p1, DisplayableItem<IdT> p2)
        {
            // State decides first, as in the other item classes. Within one state, ids are
            // compared by their string forms.
            if (p1.State != p2.State)
            {
                //Empty or Missing sort are on the top.
                return p1.State.CompareTo(p2.State);
            }
            else
            {
                // Null ids become null strings, which String.Compare places before any other, so
                // two Empty items compare equal.
                return String.Compare(p1.Id == null ? null : p1.Id.ToString(), p2.Id == null ? null : p2.Id.ToString());
            }
        }

        /// <summary>
        /// Inplicit sorting by displable text.
        /// </summary>
        /// <remarks>ASC. Empty is top. Missing item is next of empty.</remarks>
        public static int ComparisionByText(DisplayableItem<IdT> p1, DisplayableItem<IdT> p2)
        {
            if (p1.State != p2.State)
            {
                //Empty or Missing sort are on the top.
                return p1.State.CompareTo(p2.State);
            }
            else
            {
                // For named items Text holds the formatted id-and-description, so ordering by text
                // follows the readable-first layout built in the constructor.
                return String.Compare(p1.Text, p2.Text);
            }
        }
    }

}
