// Stand-in for the Inventor interop assembly (not the real thing): the ApplicationEventsSink interface,
// its delegates and the sink helper that ApplicationEventsSink_EventProvider (007) creates. The
// provider only stores and compares these delegates, so they all take the one stand-in
// shape (params object[]). The Guid is the interface id the provider asks for, as its bytes give it.
using System.Runtime.InteropServices;

namespace Inventor
{
    /// <summary>
    /// Unlike the interop assembly, this interface carries no InterfaceType attribute and no DispId
    /// on its methods, so it is reached only as a plain managed interface, the way
    /// StandInEventSource.Raise calls it.
    /// </summary>
    [Guid("CD4C47ED-C403-4F42-B3BF-0A90F3E89D81")]
    public interface ApplicationEventsSink
    {
        void OnNewDocument(params object[] args);
        void OnInitializeDocument(params object[] args);
        void OnOpenDocument(params object[] args);
        void OnSaveDocument(params object[] args);
        void OnCloseDocument(params object[] args);
        void OnTerminateDocument(params object[] args);
        void OnActivateDocument(params object[] args);
        void OnDeactivateDocument(params object[] args);
        void OnNewView(params object[] args);
        void OnDisplayModeChange(params object[] args);
        void OnCloseView(params object[] args);
        void OnActivateView(params object[] args);
        void OnDeactivateView(params object[] args);
        void OnQuit(params object[] args);
        void OnNewEditObject(params object[] args);
        void OnTranslateDocument(params object[] args);
        void OnActiveProjectChanged(params object[] args);
        void OnDocumentChange(params object[] args);
        void OnReady(params object[] args);
        void OnMigrateDocument(params object[] args);
        void OnRestart32BitHost(params object[] args);
        void OnApplicationOptionChange(params object[] args);
    }

    /// <summary>
    /// This interface is empty in this stub. In the interop assembly it declares one event per sink
    /// method, each typed with the matching delegate below, so handlers cannot be added through it
    /// here.
    /// </summary>
    public interface ApplicationEventsSink_Event { }

    public delegate void ApplicationEventsSink_OnNewDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnInitializeDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnOpenDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnSaveDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnCloseDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnTerminateDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnActivateDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnDeactivateDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnNewViewEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnDisplayModeChangeEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnCloseViewEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnActivateViewEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnDeactivateViewEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnQuitEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnNewEditObjectEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnTranslateDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnActiveProjectChangedEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnDocumentChangeEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnReadyEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnMigrateDocumentEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnRestart32BitHostEventHandler(params object[] args);
    public delegate void ApplicationEventsSink_OnApplicationOptionChangeEventHandler(params object[] args);

    /// <summary>
    /// One helper per added handler: the provider advises it, keeps the cookie in m_dwCookie and
    /// sets one delegate; each sink method calls its delegate when it is set.
    /// </summary>
    public sealed class ApplicationEventsSink_SinkHelper : ApplicationEventsSink
    {
        public int m_dwCookie;
        public ApplicationEventsSink_OnNewDocumentEventHandler m_OnNewDocumentDelegate;
        public ApplicationEventsSink_OnInitializeDocumentEventHandler m_OnInitializeDocumentDelegate;
        public ApplicationEventsSink_OnOpenDocumentEventHandler m_OnOpenDocumentDelegate;
        public ApplicationEventsSink_OnSaveDocumentEventHandler m_OnSaveDocumentDelegate;
        public ApplicationEventsSink_OnCloseDocumentEventHandler m_OnCloseDocumentDelegate;
        public ApplicationEventsSink_OnTerminateDocumentEventHandler m_OnTerminateDocumentDelegate;
        public ApplicationEventsSink_OnActivateDocumentEventHandler m_OnActivateDocumentDelegate;
        public ApplicationEventsSink_OnDeactivateDocumentEventHandler m_OnDeactivateDocumentDelegate;
        public ApplicationEventsSink_OnNewViewEventHandler m_OnNewViewDelegate;
        public ApplicationEventsSink_OnDisplayModeChangeEventHandler m_OnDisplayModeChangeDelegate;
        public ApplicationEventsSink_OnCloseViewEventHandler m_OnCloseViewDelegate;
        public ApplicationEventsSink_OnActivateViewEventHandler m_OnActivateViewDelegate;
        public ApplicationEventsSink_OnDeactivateViewEventHandler m_OnDeactivateViewDelegate;
        public ApplicationEventsSink_OnQuitEventHandler m_OnQuitDelegate;
        public ApplicationEventsSink_OnNewEditObjectEventHandler m_OnNewEditObjectDelegate;
        public ApplicationEventsSink_OnTranslateDocumentEventHandler m_OnTranslateDocumentDelegate;
        public ApplicationEventsSink_OnActiveProjectChangedEventHandler m_OnActiveProjectChangedDelegate;
        public ApplicationEventsSink_OnDocumentChangeEventHandler m_OnDocumentChangeDelegate;
        public ApplicationEventsSink_OnReadyEventHandler m_OnReadyDelegate;
        public ApplicationEventsSink_OnMigrateDocumentEventHandler m_OnMigrateDocumentDelegate;
        public ApplicationEventsSink_OnRestart32BitHostEventHandler m_OnRestart32BitHostDelegate;
        public ApplicationEventsSink_OnApplicationOptionChangeEventHandler m_OnApplicationOptionChangeDelegate;

        public void OnNewDocument(params object[] args) { if (m_OnNewDocumentDelegate != null) m_OnNewDocumentDelegate(args); }
        public void OnInitializeDocument(params object[] args) { if (m_OnInitializeDocumentDelegate != null) m_OnInitializeDocumentDelegate(args); }
        public void OnOpenDocument(params object[] args) { if (m_OnOpenDocumentDelegate != null) m_OnOpenDocumentDelegate(args); }
        public void OnSaveDocument(params object[] args) { if (m_OnSaveDocumentDelegate != null) m_OnSaveDocumentDelegate(args); }
        public void OnCloseDocument(params object[] args) { if (m_OnCloseDocumentDelegate != null) m_OnCloseDocumentDelegate(args); }
        public void OnTerminateDocument(params object[] args) { if (m_OnTerminateDocumentDelegate != null) m_OnTerminateDocumentDelegate(args); }
        public void OnActivateDocument(params object[] args) { if (m_OnActivateDocumentDelegate != null) m_OnActivateDocumentDelegate(args); }
        public void OnDeactivateDocument(params object[] args) { if (m_OnDeactivateDocumentDelegate != null) m_OnDeactivateDocumentDelegate(args); }
        public void OnNewView(params object[] args) { if (m_OnNewViewDelegate != null) m_OnNewViewDelegate(args); }
        public void OnDisplayModeChange(params object[] args) { if (m_OnDisplayModeChangeDelegate != null) m_OnDisplayModeChangeDelegate(args); }
        public void OnCloseView(params object[] args) { if (m_OnCloseViewDelegate != null) m_OnCloseViewDelegate(args); }
        public void OnActivateView(params object[] args) { if (m_OnActivateViewDelegate != null) m_OnActivateViewDelegate(args); }
        public void OnDeactivateView(params object[] args) { if (m_OnDeactivateViewDelegate != null) m_OnDeactivateViewDelegate(args); }
        public void OnQuit(params object[] args) { if (m_OnQuitDelegate != null) m_OnQuitDelegate(args); }
        public void OnNewEditObject(params object[] args) { if (m_OnNewEditObjectDelegate != null) m_OnNewEditObjectDelegate(args); }
        public void OnTranslateDocument(params object[] args) { if (m_OnTranslateDocumentDelegate != null) m_OnTranslateDocumentDelegate(args); }
        public void OnActiveProjectChanged(params object[] args) { if (m_OnActiveProjectChangedDelegate != null) m_OnActiveProjectChangedDelegate(args); }
        public void OnDocumentChange(params object[] args) { if (m_OnDocumentChangeDelegate != null) m_OnDocumentChangeDelegate(args); }
        public void OnReady(params object[] args) { if (m_OnReadyDelegate != null) m_OnReadyDelegate(args); }
        public void OnMigrateDocument(params object[] args) { if (m_OnMigrateDocumentDelegate != null) m_OnMigrateDocumentDelegate(args); }
        public void OnRestart32BitHost(params object[] args) { if (m_OnRestart32BitHostDelegate != null) m_OnRestart32BitHostDelegate(args); }
        public void OnApplicationOptionChange(params object[] args) { if (m_OnApplicationOptionChangeDelegate != null) m_OnApplicationOptionChangeDelegate(args); }
    }
}
