// Stand-in for the Inventor interop assembly (not the real thing): the UserInputEventsSink interface,
// its delegates and the sink helper that UserInputEventsSink_EventProvider (007) creates. The
// provider only stores and compares these delegates, so they all take the one stand-in
// shape (params object[]). The Guid is the interface id the provider asks for, as its bytes give it.
using System.Runtime.InteropServices;

namespace Inventor
{
    /// <summary>
    /// The interop interface also carries ComImport and a dispatch id on each method; this one has
    /// only the Guid.
    /// </summary>
    [Guid("711F30CD-A00B-4015-93A8-397EC8F5A284")]
    public interface UserInputEventsSink
    {
        /// <summary>
        /// The interop sink methods have typed parameters, such as a command name and a
        /// NameValueMap context for OnActivateCommand; here each method takes whatever arguments it
        /// is given as one object array.
        /// </summary>
        void OnStartCommand(params object[] args);
        void OnActivateCommand(params object[] args);
        void OnTerminateCommand(params object[] args);
        void OnStopCommand(params object[] args);
        void OnContextMenuOld(params object[] args);
        void OnDrag(params object[] args);
        void OnContextMenu(params object[] args);
        void OnDoubleClick(params object[] args);
        void OnPreSelect(params object[] args);
        void OnStopPreSelect(params object[] args);
        void OnSelect(params object[] args);
        void OnUnSelect(params object[] args);
        void OnRadialMarkingMenu(params object[] args);
        void OnLinearMarkingMenu(params object[] args);
        void OnContextualMiniToolbar(params object[] args);
    }

    /// <summary>
    /// Empty here, unlike the interop assembly, where this interface declares one event per sink
    /// method, each typed by the matching delegate below.
    /// </summary>
    public interface UserInputEventsSink_Event { }

    public delegate void UserInputEventsSink_OnStartCommandEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnActivateCommandEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnTerminateCommandEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnStopCommandEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnContextMenuOldEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnDragEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnContextMenuEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnDoubleClickEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnPreSelectEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnStopPreSelectEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnSelectEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnUnSelectEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnRadialMarkingMenuEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnLinearMarkingMenuEventHandler(params object[] args);
    public delegate void UserInputEventsSink_OnContextualMiniToolbarEventHandler(params object[] args);

    /// <summary>
    /// One helper per added handler: the provider advises it, keeps the cookie in m_dwCookie and
    /// sets one delegate; each sink method calls its delegate when it is set.
    /// </summary>
    public sealed class UserInputEventsSink_SinkHelper : UserInputEventsSink
    {
        public int m_dwCookie;
        public UserInputEventsSink_OnStartCommandEventHandler m_OnStartCommandDelegate;
        public UserInputEventsSink_OnActivateCommandEventHandler m_OnActivateCommandDelegate;
        public UserInputEventsSink_OnTerminateCommandEventHandler m_OnTerminateCommandDelegate;
        public UserInputEventsSink_OnStopCommandEventHandler m_OnStopCommandDelegate;
        public UserInputEventsSink_OnContextMenuOldEventHandler m_OnContextMenuOldDelegate;
        public UserInputEventsSink_OnDragEventHandler m_OnDragDelegate;
        public UserInputEventsSink_OnContextMenuEventHandler m_OnContextMenuDelegate;
        public UserInputEventsSink_OnDoubleClickEventHandler m_OnDoubleClickDelegate;
        public UserInputEventsSink_OnPreSelectEventHandler m_OnPreSelectDelegate;
        public UserInputEventsSink_OnStopPreSelectEventHandler m_OnStopPreSelectDelegate;
        public UserInputEventsSink_OnSelectEventHandler m_OnSelectDelegate;
        public UserInputEventsSink_OnUnSelectEventHandler m_OnUnSelectDelegate;
        public UserInputEventsSink_OnRadialMarkingMenuEventHandler m_OnRadialMarkingMenuDelegate;
        public UserInputEventsSink_OnLinearMarkingMenuEventHandler m_OnLinearMarkingMenuDelegate;
        public UserInputEventsSink_OnContextualMiniToolbarEventHandler m_OnContextualMiniToolbarDelegate;

        public void OnStartCommand(params object[] args) { if (m_OnStartCommandDelegate != null) m_OnStartCommandDelegate(args); }
        public void OnActivateCommand(params object[] args) { if (m_OnActivateCommandDelegate != null) m_OnActivateCommandDelegate(args); }
        public void OnTerminateCommand(params object[] args) { if (m_OnTerminateCommandDelegate != null) m_OnTerminateCommandDelegate(args); }
        public void OnStopCommand(params object[] args) { if (m_OnStopCommandDelegate != null) m_OnStopCommandDelegate(args); }
        public void OnContextMenuOld(params object[] args) { if (m_OnContextMenuOldDelegate != null) m_OnContextMenuOldDelegate(args); }
        public void OnDrag(params object[] args) { if (m_OnDragDelegate != null) m_OnDragDelegate(args); }
        public void OnContextMenu(params object[] args) { if (m_OnContextMenuDelegate != null) m_OnContextMenuDelegate(args); }
        public void OnDoubleClick(params object[] args) { if (m_OnDoubleClickDelegate != null) m_OnDoubleClickDelegate(args); }
        public void OnPreSelect(params object[] args) { if (m_OnPreSelectDelegate != null) m_OnPreSelectDelegate(args); }
        public void OnStopPreSelect(params object[] args) { if (m_OnStopPreSelectDelegate != null) m_OnStopPreSelectDelegate(args); }
        public void OnSelect(params object[] args) { if (m_OnSelectDelegate != null) m_OnSelectDelegate(args); }
        public void OnUnSelect(params object[] args) { if (m_OnUnSelectDelegate != null) m_OnUnSelectDelegate(args); }
        public void OnRadialMarkingMenu(params object[] args) { if (m_OnRadialMarkingMenuDelegate != null) m_OnRadialMarkingMenuDelegate(args); }
        public void OnLinearMarkingMenu(params object[] args) { if (m_OnLinearMarkingMenuDelegate != null) m_OnLinearMarkingMenuDelegate(args); }
        public void OnContextualMiniToolbar(params object[] args) { if (m_OnContextualMiniToolbarDelegate != null) m_OnContextualMiniToolbarDelegate(args); }
    }
}
