namespace FenveTor.AssetManagement.UI.WhereUsed
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    using System.Windows.Forms;
    using log4net;

    using FenveTor.AssetManagement.Common;
    using FenveTor.AssetManagement.UI.WhereUsed.Properties;
    using FenveTor.InnoCielo.Meridian.Client;
    using FenveTor.InnoCielo.Meridian.Server;

    /// <summary>
    /// Represents the document content and rendition viewer form.
    /// </summary>
    public partial class DocumentsViewerForm : Form
    {
        /// <summary>
        /// Logger
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(typeof(DocumentsViewerForm));

        /// <summary>
        /// Message in window proc &#8212; user chose a command from the window menu.
        /// </summary>
        private const uint WM_SYSCOMMAND = 0x112;

        /// <summary>
        /// the hbmpItem member contains valid data.
        /// </summary>
        private const uint MIIM_BITMAP = 0x00000080;

        /// <summary>
        /// the fType member contains valid data.
        /// </summary>
        private const uint MIIM_FTYPE = 0x00000100;

        /// <summary>
        /// the wID member contains valid data.
        /// </summary>
        private const uint MIIM_ID = 0x00000002;

        /// <summary>
        /// the fState member contains valid data.
        /// </summary>
        private const uint MIIM_STATE = 0x00000001;

        /// <summary>
        /// the fType and dwTypeData members contain valid data.
        /// </summary>
        private const uint MIIM_TYPE = 0x00000010;

        /// <summary>
        /// Displays a checked menu item using a radio-button mark.
        /// </summary>
        private const uint MFT_RADIOCHECK = 0x00000200;

        /// <summary>
        ///  Specifies that the menu item is a separator.
        /// </summary>
        private const uint MFT_SEPARATOR = 0x00000800;

        /// <summary>
        ///  Specifies that the menu item is a text string. The dwTypeData member is the pointer to a null-terminated string, and the cch member is the length of the string.
        /// </summary>
        private const uint MFT_STRING = 0x00000000;

        /// <summary>
        /// Checks the menu item.
        /// </summary>
        private const uint MFS_CHECKED = 0x00000008;

        /// <summary>
        /// Enables the menu item so that it can be selected and restores it from its grayed appearance, if it is grayed.
        /// </summary>
        private const uint MFS_ENABLED = 0x00000000;

        /// <summary>
        /// Disables the menu item and grays it so that it cannot be selected.
        /// </summary>
        private const uint MFS_GRAYED = 0x00000003;

        /// <summary>
        /// Unchecks the menu item.
        /// </summary>
        private const uint MFS_UNCHECKED = 0x00000000;

        /// <summary>
        /// The uPosition parameter gives the identifier of the menu item.
        /// </summary>
        private const uint MF_BYCOMMAND = 0x00000000;

        /// <summary>
        /// Draws a horizontal dividing line.
        /// </summary>
        private const uint MF_SEPARATOR = 0x00000800;

        /// <summary>
        /// Name of the user setting that picks rendition as the default view.
        /// </summary>
        private const string RenditionIsDefaultViewSettingName = "ShowRenditions";

        /// <summary>
        /// These are window-menu command IDs and are kept far below the system command range.
        /// </summary>
        private const uint AboutViewerMenuID = 1000;

        private const uint ViewerOptionsMenuID = 1001;

        private const uint ShowContentMenuID = 1002;

        private const uint ShowRenditionMenuID = 1003;

        private const uint AlwaysOnTopMenuID = 1004;

        /// <summary>
        /// Specifies viewer property.
        /// </summary>
        public enum Property
        {
            /// <summary>
            /// XRef path property.
            /// </summary>
            XRefPath,

            /// <summary>
            /// Is rendition property.
            /// </summary>
            IsRendition
        }

        /// <summary>
        /// Specifies viewer property names.
        /// </summary>
        private static readonly Dictionary<Property, string> propertyNames = new Dictionary<Property, string>()
        {
            { Property.XRefPath, "XRefPath" },
            { Property.IsRendition, "IsRendition" },
        };

        /// <summary>
        /// The document to view.
        /// </summary>
        private BCDocument document;

        /// <summary>
        /// The current user has privilege to view content.
        /// </summary>
        private bool userHasViewContentPrivilege = false;

        /// <summary>
        /// The path of document content.
        /// </summary>
        private string contentPath;

        /// <summary>
        /// The format of document content.
        /// </summary>
        private string contentFormat;

        /// <summary>
        /// The message to display on content viewer.
        /// </summary>
        private string contentMessage;

        /// <summary>
        /// Incoming references for the current document's content, filled on first content
        /// retrieval and emptied by Reset.
        /// </summary>
        private List<object> contentXRefs = new List<object>();

        /// <summary>
        /// The current user has privilege to view rendition.
        /// </summary>
        private bool userHasViewRenditionPrivilege = false;

        /// <summary>
        /// The path of rendition.
        /// </summary>
        private string renditionPath;

        /// <summary>
        /// The message to display on rendition viewer.
        /// </summary>
        private string renditionMessage;

        /// <summary>
        /// The format of rendition.
        /// </summary>
        private string renditionFormat;

        /// <summary>
        /// Obtained in Load; IntPtr.Zero until then.
        /// </summary>
        private IntPtr systemMenuHandle;

        /// <summary>
        /// null means no view is chosen (after Reset or when the user has neither privilege), false
        /// means content and true means rendition. It drives the check marks and graying in
        /// SyncSystemMenuState.
        /// </summary>
        private bool? renditionSelected;

        /// <summary>
        /// Represent a menu item. This structure is used with the GetMenuItemInfo, SetMenuItemInfo and InsertMenuItem functions.
        /// </summary>
        struct MENUITEMINFO
        {
            /// <summary>
            /// The size, in bytes, of this structure. 
            /// </summary>
            public uint cbSize;

            /// <summary>
            /// The members to retrieve or set. 
            /// </summary>
            public uint fMask;

            /// <summary>
            /// The menu item type. This member can be a combination of the following menu item type flag.
            /// </summary>
            public uint fType;

            /// <summary>
            /// The menu item state. This member can be one or more of the following menu item state flags.
            /// </summary>
            public uint fState;

            /// <summary>
            /// The menu item identifier.
            /// </summary>
            public uint wID;

            /// <summary>
            /// Handle to the drop-down menu or submenu associated with the menu item.
            /// </summary>
            public IntPtr hSubMenu;

            /// <summary>
            /// Handle to the bitmap to display next to the item if it is checked.
            /// </summary>
            public IntPtr hbmpChecked;

            /// <summary>
            /// Handle to the bitmap to display next to the item if it is not checked.
            /// </summary>
            public IntPtr hbmpUnchecked;

            /// <summary>
            /// Application-defined value associated with the menu item.
            /// </summary>
            public IntPtr dwItemData;

            /// <summary>
            /// Contents of the menu item.
            /// </summary>
            public string dwTypeData;

            /// <summary>
            /// The length of the menu item text when information is received about a menu item of the MFT_STRING type.
            /// </summary>
            public uint cch;

            /// <summary>
            /// Handle to the bitmap to display next to the item.
            /// </summary>
            public IntPtr hbmpItem;

            /// <summary>
            /// Size of MENUITEMINFO structure.
            /// </summary>
            public static uint sizeOf
            {
                get
                {
                    // This is the unmanaged size, which differs by process bitness because of the
                    // pointer and string fields. For example, it is 48 bytes in a 32-bit process
                    // and 80 in a 64-bit one.
                    return (uint)Marshal.SizeOf(typeof(MENUITEMINFO));
                }
            }
        }

        /// <summary>
        /// Gets the handle of the system or window menu.
        /// </summary>
        /// <param name="hWnd">Window handle.</param>
        /// <param name="bRevert">Revert settings.</param>
        /// <returns>Handle.</returns>
        /// <remarks>Managed replacement of user32's GetSystemMenu, which Mono lacks: the window menu is
        /// the form's context menu, made on first use, and the window's handle stands for it.</remarks>
        private static IntPtr GetSystemMenu(IntPtr hWnd, bool bRevert)
        {
            var form = (Form)Control.FromHandle(hWnd);
            if (form.ContextMenuStrip == null)
                form.ContextMenuStrip = new ContextMenuStrip();
            return hWnd;
        }

        /// <summary>
        /// The window menu that a menu handle stands for; null for none.
        /// </summary>
        private static ContextMenuStrip SystemMenuOf(IntPtr hMenu)
        {
            return (Control.FromHandle(hMenu) as Form)?.ContextMenuStrip;
        }

        /// <summary>
        /// The position of the item with the identifier; -1 for none.
        /// </summary>
        private static int IndexOfMenuItem(ContextMenuStrip menu, uint id)
        {
            for (int i = 0; i < menu.Items.Count; i++)
                if (menu.Items[i].Tag is uint && (uint)menu.Items[i].Tag == id)
                    return i;
            return -1;
        }

        /// <summary>
        /// Determines the number of items in a menu.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <returns>Number of items.</returns>
        /// <remarks>Managed replacement of user32's GetMenuItemCount.</remarks>
        private static int GetMenuItemCount(IntPtr hMenu)
        {
            var menu = SystemMenuOf(hMenu);
            return menu == null ? -1 : menu.Items.Count;
        }

        /// <summary>
        /// Retrieves the menu item identifier of a menu item located at the specified position in a menu.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <param name="nPos">Menu item position.</param>
        /// <returns>Menu item identifier.</returns>
        /// <remarks>Managed replacement of user32's GetMenuItemID.</remarks>
        private static uint GetMenuItemID(IntPtr hMenu, int nPos)
        {
            var menu = SystemMenuOf(hMenu);
            return menu != null && nPos >= 0 && nPos < menu.Items.Count && menu.Items[nPos].Tag is uint ? (uint)menu.Items[nPos].Tag : 0xFFFFFFFF;
        }

        /// <summary>
        /// Inserts a new menu item into a menu, moving other items down the menu.
        /// </summary>
        /// <param name="hmenu">A handle to the menu to be changed.</param>
        /// <param name="position">The menu item before which the new menu item is to be inserted.</param>
        /// <param name="flags">Controls the interpretation of the uPosition parameter and the content, appearance, and behavior of the new menu item.</param>
        /// <param name="item_id">The identifier of the new menu item or, if the uFlags parameter has the MF_POPUP flag set, a handle to the drop-down menu or submenu.</param>
        /// <param name="item_text">The content of the new menu item.</param>
        /// <returns>If the function succeeds, the return value is true.</returns>
        /// <remarks>Managed replacement of user32's InsertMenu (by command).</remarks>
        private static bool InsertMenu(IntPtr hmenu, uint position, uint flags, uint item_id, string item_text)
        {
            var item = new MENUITEMINFO { fType = (flags & MF_SEPARATOR) != 0 ? MFT_SEPARATOR : MFT_STRING, wID = item_id, dwTypeData = item_text };
            return InsertMenuItem(hmenu, position, false, ref item);
        }

        /// <summary>
        /// Inserts a new menu item at the specified position in a menu.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <param name="uItem">The identifier or position of the menu item before which to insert the new item.</param>
        /// <param name="fByPosition">The meaning of uItem and whether the new menu item is inserted by position.</param>
        /// <param name="lpmii">The menu item to insert.</param>
        /// <returns>If the function succeeds, the return value is nonzero.</returns>
        /// <remarks>Managed replacement of user32's InsertMenuItem (by command): the new item goes before
        /// the item with the identifier uItem, or last when none has it. Choosing it sends the form
        /// WM_SYSCOMMAND with the item's identifier, as the window menu does.</remarks>
        private static bool InsertMenuItem(IntPtr hMenu, uint uItem, bool fByPosition, [In] ref MENUITEMINFO lpmii)
        {
            var menu = SystemMenuOf(hMenu);
            if (menu == null)
                return false;
            var form = (DocumentsViewerForm)Control.FromHandle(hMenu);
            uint id = lpmii.wID;
            ToolStripItem item = (lpmii.fType & MFT_SEPARATOR) != 0 ? (ToolStripItem)new ToolStripSeparator() : new ToolStripMenuItem(lpmii.dwTypeData);
            item.Tag = id;
            item.Click += (sender, e) =>
            {
                var message = Message.Create(hMenu, (int)WM_SYSCOMMAND, new IntPtr(id), IntPtr.Zero);
                form.WndProc(ref message);
            };
            int index = IndexOfMenuItem(menu, uItem);
            menu.Items.Insert(index < 0 ? menu.Items.Count : index, item);
            return (lpmii.fMask & MIIM_STATE) == 0 || SetMenuItemInfo(hMenu, id, false, ref lpmii);
        }

        /// <summary>
        /// Retrieves information about a menu item.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <param name="uItem">The identifier or position of the menu item to get information about.</param>
        /// <param name="fByPosition">The meaning of uItem.</param>
        /// <param name="lpmii">The menu item information.</param>
        /// <returns>If the function succeeds, the return value is true.</returns>
        [DllImport("user32.dll", SetLastError = true)]
        private static extern bool GetMenuItemInfo(IntPtr hMenu, uint uItem, bool fByPosition, ref MENUITEMINFO lpmii);

        /// <summary>
        /// Changes information about a menu item.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <param name="uItem">The identifier or position of the menu item to change.</param>
        /// <param name="fByPosition">Meaning of uItem.</param>
        /// <param name="lpmii">The new menu item information.</param>
        /// <returns>If the function succeeds, the return value is true.</returns>
        /// <remarks>Managed replacement of user32's SetMenuItemInfo (by command; the state only).</remarks>
        private static bool SetMenuItemInfo(IntPtr hMenu, uint uItem, bool fByPosition, [In] ref MENUITEMINFO lpmii)
        {
            var menu = SystemMenuOf(hMenu);
            int index = menu == null ? -1 : IndexOfMenuItem(menu, uItem);
            if (index < 0)
                return false;
            if ((lpmii.fMask & MIIM_STATE) != 0)
            {
                menu.Items[index].Enabled = (lpmii.fState & MFS_GRAYED) == 0;
                var menuItem = menu.Items[index] as ToolStripMenuItem;
                if (menuItem != null)
                    menuItem.Checked = (lpmii.fState & MFS_CHECKED) != 0;
            }
            return true;
        }

        /// <summary>
        /// Enables, disables, or grays the specified menu item.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <param name="uIDEnableItem">The menu item to be enabled, disabled, or grayed, as determined by uEnable.</param>
        /// <param name="uEnable">Controls the interpretation of uIDEnableItem and indicates whether the menu item is enabled, disabled, or grayed.</param>
        /// <returns>If the function succeeds, the return value is true.</returns>
        [DllImport("user32.dll", SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        private static extern bool EnableMenuItem(IntPtr hMenu, uint uIDEnableItem, uint uEnable);

        /// <summary>
        /// Sets the state of the specified menu item's check-mark attribute to either selected or clear.
        /// </summary>
        /// <param name="hMenu">Handle to the menu.</param>
        /// <param name="uIDCheckItem">The identifier or position of the menu item whose check-mark attribute is to be set.</param>
        /// <param name="uCheck">Controls how uIDCheckItem is interpreted and whether the check-mark attribute is set or cleared.</param>
        /// <returns>The previous state of the menu item.</returns>
        [DllImport("user32.dll", SetLastError = true)]
        [return: MarshalAs(UnmanagedType.U4)]
        private static extern uint CheckMenuItem(IntPtr hMenu, uint uIDCheckItem, uint uCheck);

        /// <summary>
        /// Initializes a new instance of the DocumentsViewerForm class.
        /// </summary>
        public DocumentsViewerForm()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Gets or sets the document.
        /// </summary>
        public BCDocument Document
        {
            get { return this.document; }
            set
            {
                // Assigning the same document again is ignored, so privileges are not checked
                // again and the document is not disposed.
                if (value == this.document)
                    return;

                // The form owns its document: Reset disposes the previous one before the new one
                // is taken.
                this.Reset();

                // Setting null leaves the form in the cleared state that Reset produced, and Reset
                // has already synced the menu.
                if (value == null)
                    return;

                this.document = value;
                if (this.document != null)
                {
                    // Both privilege checks pass the same flags, so content and rendition access
                    // are judged by the same inheritance rules.
                    PrivilegeInfoFlags privilegeFlags =
                        PrivilegeInfoFlags.PrivilegeInheritedFromParentManual |
                        PrivilegeInfoFlags.PrivilegeInheritedFromParentOverriden |
                        PrivilegeInfoFlags.PrivilegeInheritedFromGroup;

                    this.userHasViewContentPrivilege =
                        this.document.Repository.HasPrivilege(
                            this.document.Repository.User,
                            document.ID,
                            Names.Privileges.ViewDocumentContent.name,
                            privilegeFlags);

                    this.userHasViewRenditionPrivilege =
                        this.document.Repository.HasPrivilege(
                            this.document.Repository.User,
                            document.ID,
                            Names.Privileges.ViewDocumentRendition.name,
                            privilegeFlags);

                    // Either privilege is enough to open the default view, even if the user lacks
                    // the privilege for that view. For example, with rendition as the default and
                    // only the content privilege, the rendition view opens with its no-privilege
                    // message, and the user can switch through the menu.
                    if (this.userHasViewContentPrivilege || this.userHasViewRenditionPrivilege)
                    {
                        if (this.RenditionIsDefaultView())
                            this.ShowRendition();
                        else
                            this.ShowContent();
                    }
                    else
                        this.ShowUserHasNotPrivilegeToViewContentOrRendition();
                }
                else
                    this.ShowDocumentDoesNotSelected();

                // On the no-privilege path renditionSelected stays null from Reset, so both view
                // items remain grayed.
                this.SyncSystemMenuState();
            }
        }

        private bool RenditionIsDefaultView()
        {
            var value = RegistryHelper.GetAmmClientUserSettingValue(DocumentsViewerForm.RenditionIsDefaultViewSettingName);
            // An unset setting means content is the default view, and any nonzero stored number
            // selects rendition. The stored value must be a boxed int, or the cast throws.
            return value != null && (int)value != 0;
        }

        /// <summary>
        /// Retrieves content information.
        /// </summary>
        private void RetrieveContentInfo()
        {
            // Content information has already been retrieved.
            if (this.contentPath != null)
                return;

            if (this.document != null)
            {
                if (this.userHasViewContentPrivilege)
                {
                    using (BCDocumentUI documentUI = new BCDocumentUI(this.document))
                    {
                        this.contentPath = documentUI.Location(CacheSyncKind.csyncSyncDocument);
                        this.contentFormat = document.ViewerData;

                        // References are gathered only on the first retrieval for a document, so
                        // contentXRefs gets no duplicates when the view is switched back and
                        // forth.
                        using(BCEdmItemsUI xrefs = new BCEdmItemsUI(document))
                        {
                            xrefs.SetOptions(ItemOptionFlags.result2Enable | ItemOptionFlags.symbolic | ItemOptionFlags.managed);
                            xrefs.InvokeCommand(this, ItemCommand.SYSITEMCMD_XREF_IN);

                            if (xrefs.LastResult != null)
                            {                                        
                                foreach(object xrefItem in xrefs.LastResult)
                                    this.contentXRefs.Add(xrefItem);
                            }
                        }                        
                    }
                }
                else
                    this.contentMessage = AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_UserDoesNotHavePrivilegeToViewDocumentContent;
            }
            else
                this.contentMessage = AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_DocumentIsNotSelected;

            // An empty string marks the information as retrieved even when no path was found.
            // Later calls return early, and only Reset brings back null so the next call fetches
            // again.
            if (string.IsNullOrEmpty(this.contentPath))
                this.contentPath = string.Empty;
        }

        /// <summary>
        /// Retrieves rendition information.
        /// </summary>
        private void RetrieveRenditionInfo()
        {
            // Rendition information has already been retrieved.
            if (this.renditionPath != null)
                return;

            if (this.document != null)
            {
                using (BCDocumentUI documentUI = new BCDocumentUI(this.document))
                {
                    if (this.userHasViewRenditionPrivilege)
                    {
                        this.renditionPath = documentUI.Rendition;

                        // The format is loaded only when a rendition exists; otherwise the message
                        // explains why nothing is shown.
                        if (!string.IsNullOrEmpty(this.renditionPath))
                            this.renditionFormat = document.Repository.LoadPropertyValue(document, "BCRenditionPropertySet._VIEWERDATA", PropertyDefFlags.WithLock) as string;
                        else
                            this.renditionMessage = AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_RenditionIsNotExistOrRenditionStreamIsEmpty;
                    }
                    else
                        this.renditionMessage = AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_UserDoesNotHavePrivilegeToViewRendition;
                }
            }
            else
                this.renditionMessage = AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_DocumentIsNotSelected;

            // As with content, an empty string caches a failed lookup until Reset.
            if (string.IsNullOrEmpty(this.renditionPath))
                this.renditionPath = string.Empty;
        }

        private void ShowDocumentDoesNotSelected()
        {
            this.Text = AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_DocumentIsNotSelected;
            this.axAMViewX1.PutBgString(
                    AssetManagement_UI_WhereUsed.DocumentViewerForm_ViewerMessage_DocumentIsNotSelected,
                    InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);
        }

        private void ShowUserHasNotPrivilegeToViewContentOrRendition()
        {
            // The title and the viewer background both give the reason nothing is shown.
            this.Text = AssetManagement_UI_WhereUsed.DocumentViewerForm_UserHasNotPrivilegeToViewDocumentContentOrRendition;
            this.axAMViewX1.PutBgString(
                    AssetManagement_UI_WhereUsed.DocumentViewerForm_UserHasNotPrivilegeToViewDocumentContentOrRendition,
                    InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);
        }

        private void ShowContent()
        {
            // This dereferences the document, so it needs a document to be set. The view items are
            // grayed while the document is null, which keeps WndProc from reaching this without
            // one.
            this.Text = string.Format(AssetManagement_UI_WhereUsed.DocumentViewerForm_ContentTitleTemplate, this.document.DisplayName);
            // The choice is recorded before retrieval, so the menu check follows the chosen view
            // even when nothing can be shown.
            this.renditionSelected = false;
            this.RetrieveContentInfo();
            // Cleared first so the viewer keeps neither the rendition flag nor references from an
            // earlier view.
            this.ResetViewerProperty(Property.IsRendition);
            this.ResetViewerProperty(Property.XRefPath);

            if (!string.IsNullOrEmpty(this.contentPath))
            {
                foreach (object xrefPath in this.contentXRefs)
                {
                    // Called once per reference; the viewer is given each path in turn.
                    this.SetViewerProperty(Property.XRefPath, xrefPath);
                }   
                
                // Hotspot editing is turned off before the file is opened.
                object editHotspots = "AllowEditHotspots";
                object notAllow = false;
                this.axAMViewX1.PutProperty(ref editHotspots, ref notAllow);
                this.axAMViewX1.ShowFileEx2(this.contentPath, (int)InnoCielo.Interop.AMViewX2Ex.BCViewerStartupFlags.ShowFileEx2ShowFile, this.contentFormat, this.document.ID, null, null);
                // Clears any message left from an earlier view once a file is shown.
                this.axAMViewX1.PutBgString(null, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);
            }
            else
            {
                if (!string.IsNullOrEmpty(this.contentMessage))
                    this.axAMViewX1.PutBgString(this.contentMessage, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);
                else
                    this.axAMViewX1.PutBgString(null, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);

                // No path means no file: the viewer is emptied after the message is set.
                this.axAMViewX1.ShowFileEx2(null, (int)InnoCielo.Interop.AMViewX2Ex.BCViewerStartupFlags.ShowFileEx2NoFile, null, null, null, null);
            }

            this.SyncSystemMenuState();
        }

        private void ShowRendition()
        {
            this.Text = string.Format(AssetManagement_UI_WhereUsed.DocumentViewerForm_RenditionTitleTemplate, this.document.DisplayName);
            this.renditionSelected = true;
            this.RetrieveRenditionInfo();
            // Rendition views get no references, so only the rendition flag is set.
            this.SetViewerProperty(Property.IsRendition, true);
            this.ResetViewerProperty(Property.XRefPath);

            if (!string.IsNullOrEmpty(this.renditionPath))
            {
                object editHotspots = "AllowEditHotspots";
                object notAllow = false;
                this.axAMViewX1.PutProperty(ref editHotspots, ref notAllow);
                this.axAMViewX1.ShowFileEx2(this.renditionPath, (int)InnoCielo.Interop.AMViewX2Ex.BCViewerStartupFlags.ShowFileEx2ShowFile, this.renditionFormat, this.document.ID, null, null);
                this.axAMViewX1.PutBgString(null, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);
            }
            else
            {
                if (!string.IsNullOrEmpty(this.renditionMessage))
                    this.axAMViewX1.PutBgString(this.renditionMessage, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);
                else
                    this.axAMViewX1.PutBgString(null, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NOELLIPSES);

                this.axAMViewX1.ShowFileEx2(null, (int)InnoCielo.Interop.AMViewX2Ex.BCViewerStartupFlags.ShowFileEx2NoFile, null, null, null, null);
            }

            this.SyncSystemMenuState();
        }

        /// <summary>
        /// Reset form.
        /// </summary>
        private void Reset()
        {
            // The document is disposed here because the form owns it.
            if (this.document != null && !this.document.IsDisposed)
                this.document.Dispose();

            this.document = null;

            this.Text = AssetManagement_UI_WhereUsed.WhereUsedForm_ViewerCaption_ThereIsNotSelectedDocument;
            this.userHasViewContentPrivilege = false;
            this.contentPath = null;
            this.contentFormat = null;
            this.contentMessage = null;
            this.contentXRefs.Clear();
            this.userHasViewRenditionPrivilege = false;
            this.renditionPath = null;
            this.renditionMessage = null;
            this.renditionFormat = null;

            this.ResetViewerProperty(Property.XRefPath);
            this.ResetViewerProperty(Property.IsRendition);

            // The viewer's message and file are cleared along with the fields, so nothing from the
            // old document stays on screen.
            this.axAMViewX1.PutBgString(null, InnoCielo.Interop.AMViewX2Ex.BGSTRINGTYPES.BGSTR_NORMAL);
            this.axAMViewX1.ShowFileEx2(null, (int)InnoCielo.Interop.AMViewX2Ex.BCViewerStartupFlags.ShowFileEx2NoFile, null, null, null, null);

            // With null, both view items are grayed and unchecked until a view is shown.
            this.renditionSelected = null;

            this.SyncSystemMenuState();
        }

        /// <summary>
        /// Document viewer form closing handler.
        /// </summary>
        /// <param name="sender">Event sender.</param>
        /// <param name="e">Event arguments.</param>
        private void DocumentsViewer_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        /// <summary>
        /// Viewer form closed handler.
        /// </summary>
        /// <param name="sender">Event sender.</param>
        /// <param name="e">Event arguments.</param>
        private void DocumentsViewerForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The form owns the document, so it is disposed on close unless that has already
            // happened.
            if (this.document != null && !this.document.IsDisposed)
                this.document.Dispose();

            // The viewer control is disposed as soon as the form has closed.
            this.axAMViewX1.Dispose();
        }

        /// <summary>
        /// Window load event handler.
        /// </summary>
        /// <param name="sender">Event sender.</param>
        /// <param name="e">Event arguments.</param>
        private void DocumentsViewerForm_Load(object sender, EventArgs e)
        {
            // Restores the always-on-top choice that WndProc stores in the settings.
            this.TopMost = Settings.Default.DocumentViewerForm_TopMost;

            // With false this returns the window menu in use, so the items inserted below become
            // part of it.
            this.systemMenuHandle = DocumentsViewerForm.GetSystemMenu(this.Handle, false);           
            // Items are inserted by command before the current last window-menu item. Each new
            // item lands just above that item and below the ones inserted earlier, so the menu
            // reads: show content, show rendition, separator, always on top, separator, then the
            // last item.
            uint positionToInsert = DocumentsViewerForm.GetMenuItemID(this.systemMenuHandle, DocumentsViewerForm.GetMenuItemCount(this.systemMenuHandle) - 1);

            // show content menu
            var showContentMenuInfo = new MENUITEMINFO()
            {
                cbSize = MENUITEMINFO.sizeOf,
                fMask = MIIM_STATE | MIIM_ID | MIIM_TYPE,
                fType = DocumentsViewerForm.MFT_RADIOCHECK,
                fState = DocumentsViewerForm.MFS_GRAYED,
                wID = DocumentsViewerForm.ShowContentMenuID,
                dwTypeData = AssetManagement_UI_WhereUsed.DocumentViewerForm_Menu_ShowContent,
                cch = 255
            };
            // Inserted grayed and unchecked; the real state comes from SyncSystemMenuState.
            DocumentsViewerForm.InsertMenuItem(this.systemMenuHandle, positionToInsert, false, ref showContentMenuInfo);

            // show rendition menu
            var showRenditionMenuInfo = new MENUITEMINFO()
            {
                cbSize = MENUITEMINFO.sizeOf,
                fMask = MIIM_STATE | MIIM_ID | MIIM_TYPE,
                fType = DocumentsViewerForm.MFT_RADIOCHECK,
                fState = DocumentsViewerForm.MFS_GRAYED,
                wID = DocumentsViewerForm.ShowRenditionMenuID,
                dwTypeData = AssetManagement_UI_WhereUsed.DocumentViewerForm_Menu_ShowRendition,
                cch = 255
            };
            DocumentsViewerForm.InsertMenuItem(this.systemMenuHandle, positionToInsert, false, ref showRenditionMenuInfo);

            // Separator between the view choices and always on top.
            DocumentsViewerForm.InsertMenu(this.systemMenuHandle, positionToInsert, DocumentsViewerForm.MF_SEPARATOR, 0, null);

            // always on top menu
            var alwaysOnTopMenuInfo = new MENUITEMINFO()
            {
                cbSize = MENUITEMINFO.sizeOf,
                fMask = MIIM_STATE | MIIM_ID | MIIM_TYPE,
                fType = MFT_STRING,
                fState = MFS_UNCHECKED | (this.TopMost ? MFS_CHECKED : MFS_UNCHECKED),
                wID = DocumentsViewerForm.AlwaysOnTopMenuID,
                dwTypeData = AssetManagement_UI_WhereUsed.DocumentViewerForm_Menu_AlwaysOnTop,
                cch = 255
            };
            DocumentsViewerForm.InsertMenuItem(this.systemMenuHandle, positionToInsert, false, ref alwaysOnTopMenuInfo);

            DocumentsViewerForm.InsertMenu(this.systemMenuHandle, positionToInsert, DocumentsViewerForm.MF_SEPARATOR, 0, null);

            // Before Load the menu handle is zero, so menu updates made by the Document setter or
            // Reset have no effect. This call applies the real grayed and checked state once the
            // items exist.
            this.SyncSystemMenuState();
        }

        /// <summary>
        /// Synchronize system menu state.
        /// </summary>
        private void SyncSystemMenuState()
        {
            // show content menu
            var showContentMenuInfo = new MENUITEMINFO()
            {
                cbSize = MENUITEMINFO.sizeOf,
                fMask = MIIM_STATE,
                fState = (this.document == null || !this.renditionSelected.HasValue ? DocumentsViewerForm.MFS_GRAYED : DocumentsViewerForm.MFS_ENABLED) |
                         (this.renditionSelected ?? true ? DocumentsViewerForm.MFS_UNCHECKED : DocumentsViewerForm.MFS_CHECKED),
            };
            // With renditionSelected false and a document set, this item is enabled and checked.
            // With null it is grayed and unchecked, since null ?? true gives unchecked.
            DocumentsViewerForm.SetMenuItemInfo(this.systemMenuHandle, DocumentsViewerForm.ShowContentMenuID, false, ref showContentMenuInfo);

            // show rendition menu
            var showRenditionMenuInfo = new MENUITEMINFO()
            {
                cbSize = MENUITEMINFO.sizeOf,
                fMask = MIIM_STATE,
                fState = (this.document == null || !this.renditionSelected.HasValue ? DocumentsViewerForm.MFS_GRAYED : DocumentsViewerForm.MFS_ENABLED) |
                         (this.renditionSelected ?? false ? DocumentsViewerForm.MFS_CHECKED : DocumentsViewerForm.MFS_UNCHECKED),
            };
            // With renditionSelected true and a document set, this item is checked. With null it
            // is grayed and unchecked, since null ?? false gives unchecked.
            DocumentsViewerForm.SetMenuItemInfo(this.systemMenuHandle, DocumentsViewerForm.ShowRenditionMenuID, false, ref showRenditionMenuInfo);

            // always on top menu
            var alwaysOnTopMenuInfo = new MENUITEMINFO()
            {
                cbSize = MENUITEMINFO.sizeOf,
                fMask = MIIM_STATE,
                fState = MFS_ENABLED | (this.TopMost ? MFS_CHECKED : MFS_UNCHECKED),
            };
            // Always on top stays enabled whether or not a document is set; only its check mark
            // follows TopMost.
            SetMenuItemInfo(this.systemMenuHandle, AlwaysOnTopMenuID, false, ref alwaysOnTopMenuInfo);
        }

        /// <summary>
        /// Windows Procedure.
        /// </summary>
        /// <param name="m">Message.</param>
        protected override void WndProc(ref Message m)
        {
            // Only window-menu commands are examined; all other messages go straight to the base
            // handler.
            if (m.Msg == (int)WM_SYSCOMMAND)
            {
                // The command ID arrives in WParam.
                switch (m.WParam.ToInt32())
                {
                    // About Viewer menu
                    case (int)AboutViewerMenuID:
                        this.axAMViewX1.AboutBox();
                        break;
                    // Viewer options menu
                    case (int)ViewerOptionsMenuID:
                        // The viewer gets this window's handle as an int.
                        this.axAMViewX1.ViewOpts(this.Handle.ToInt32());
                        break;
                    // show content menu
                    case (int)ShowContentMenuID:
                        this.ShowContent();
                        break;
                    // show rendition menu
                    case (int)ShowRenditionMenuID:
                        this.ShowRendition();
                        break;
                    // always on top menu
                    case (int)AlwaysOnTopMenuID:
                        // Toggles, stores the new value in the settings for the next load, then
                        // updates the check mark.
                        this.TopMost = !this.TopMost;
                        Settings.Default.DocumentViewerForm_TopMost = this.TopMost;
                        this.SyncSystemMenuState();
                        break;
                }
            }

            // Every message still reaches the default handling, so built-in window-menu commands
            // such as move and close keep working.
            base.WndProc(ref m);
        }

        private object GetViewerProperty(Property property)
        {
            object propertyName = DocumentsViewerForm.propertyNames[property];
            object value = null;
            this.axAMViewX1.GetProperty(ref propertyName, ref value);
            return value;
        }

        private void SetViewerProperty(Property property, object value)
        {
            // Every Property value needs an entry in propertyNames; an unmapped one throws
            // KeyNotFoundException here.
            object propertyName = DocumentsViewerForm.propertyNames[property];
            this.axAMViewX1.PutProperty(ref propertyName, ref value);
        }

        private void ResetViewerProperty(Property property)
        {
            object propertyName = DocumentsViewerForm.propertyNames[property];
            // An empty string is the value used to clear a viewer property.
            object value = string.Empty;
            this.axAMViewX1.PutProperty(ref propertyName, ref value);
        }
    }
}
