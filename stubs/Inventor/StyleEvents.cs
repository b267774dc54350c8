// Stand-in for the Inventor interop assembly (not the real thing): the StyleEventsSink interface,
// its delegates and the sink helper that StyleEventsSink_EventProvider (007) creates. The
// provider only stores and compares these delegates, so they all take the one stand-in
// shape (params object[]). The Guid is the interface id the provider asks for, as its bytes give it.
using System.Runtime.InteropServices;

namespace Inventor
{
    [Guid("A52071CF-BF9F-45BA-A7D5-E5AAA2682B4D")]
    public interface StyleEventsSink
    {
        void OnDelete(params object[] args);
        void OnNewStyle(params object[] args);
        void OnActivateStyle(params object[] args);
        void OnStyleChange(params object[] args);
        void OnMigrateStyleLibrary(params object[] args);
    }

    public interface StyleEventsSink_Event { }

    public delegate void StyleEventsSink_OnDeleteEventHandler(params object[] args);
    public delegate void StyleEventsSink_OnNewStyleEventHandler(params object[] args);
    public delegate void StyleEventsSink_OnActivateStyleEventHandler(params object[] args);
    public delegate void StyleEventsSink_OnStyleChangeEventHandler(params object[] args);
    public delegate void StyleEventsSink_OnMigrateStyleLibraryEventHandler(params object[] args);

    /// <summary>
    /// One helper per added handler: the provider advises it, keeps the cookie in m_dwCookie and
    /// sets one delegate; each sink method calls its delegate when it is set.
    /// </summary>
    public sealed class StyleEventsSink_SinkHelper : StyleEventsSink
    {
        public int m_dwCookie;
        public StyleEventsSink_OnDeleteEventHandler m_OnDeleteDelegate;
        public StyleEventsSink_OnNewStyleEventHandler m_OnNewStyleDelegate;
        public StyleEventsSink_OnActivateStyleEventHandler m_OnActivateStyleDelegate;
        public StyleEventsSink_OnStyleChangeEventHandler m_OnStyleChangeDelegate;
        public StyleEventsSink_OnMigrateStyleLibraryEventHandler m_OnMigrateStyleLibraryDelegate;

        public void OnDelete(params object[] args) { if (m_OnDeleteDelegate != null) m_OnDeleteDelegate(args); }
        public void OnNewStyle(params object[] args) { if (m_OnNewStyleDelegate != null) m_OnNewStyleDelegate(args); }
        public void OnActivateStyle(params object[] args) { if (m_OnActivateStyleDelegate != null) m_OnActivateStyleDelegate(args); }
        public void OnStyleChange(params object[] args) { if (m_OnStyleChangeDelegate != null) m_OnStyleChangeDelegate(args); }
        public void OnMigrateStyleLibrary(params object[] args) { if (m_OnMigrateStyleLibraryDelegate != null) m_OnMigrateStyleLibraryDelegate(args); }
    }
}
