/*
 * Exposes the callbacks of a COM connection point as .NET events. Each handler added to one of
 * these events gets its own ApplicationEventsSink_SinkHelper, which is advised on the connection
 * point found through the container passed to the constructor; removing the handler unadvises that
 * helper with its stored cookie. The connection point and the helper list are created lazily by
 * Init on the first add. They are released when the last helper is removed, when the finalizer
 * runs, or when Dispose runs the finalizer body directly. Every event shares the one list and
 * connection point, and every accessor locks on the instance while touching them.
 */
namespace Inventor {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;
    using stdole;
    using Inventor;
    
    
    internal sealed partial class ApplicationEventsSink_EventProvider : Inventor.ApplicationEventsSink_Event, System.IDisposable {
        
        /// <summary>
        /// Held weakly so this provider does not by itself keep the container alive. Init reads
        /// Target, so the container must still be live at the first subscription after construction
        /// and at the first one after a full release.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        
        /// <summary>
        /// Every advised helper for all events together, in the order they were added. It is null
        /// until Init runs and null again after the last helper is removed. Its total count, not a
        /// count per event, decides when the connection point is released.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Set by Init together with the helper list and cleared together with it. A null value is
        /// what each add checks to decide that Init must run before advising.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the interface ID built from the byte table and starts
        /// an empty helper list. It is only called from an add accessor, under the instance lock,
        /// when no connection point is held.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint oConnectionPoint = null;
            // Guid(byte[]) requires exactly 16 bytes, and FindConnectionPoint matches this ID
            // against the interfaces the container supports, so the table must stay intact.
            System.Guid IID_ApplicationEventsSink = new System.Guid(new System.Byte[] { ((System.Byte)(237)), ((System.Byte)(71)), ((System.Byte)(76)), ((System.Byte)(205)), ((System.Byte)(3)), ((System.Byte)(196)), ((System.Byte)(66)), ((System.Byte)(79)), ((System.Byte)(179)), ((System.Byte)(191)), ((System.Byte)(10)), ((System.Byte)(144)), ((System.Byte)(243)), ((System.Byte)(232)), ((System.Byte)(157)), ((System.Byte)(129)) });
            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(this.m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref IID_ApplicationEventsSink, out oConnectionPoint);
            this.m_ConnectionPoint = oConnectionPoint;
            // A fresh list replaces any old one. Init only runs when the connection point is null,
            // and the release paths drop the list at the same moment, so no advised helper is
            // discarded here.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Each add creates a separate helper and advise cookie, so the same delegate added twice
        /// is advised twice and needs two removes before it stops being called.
        /// </summary>
        public event ApplicationEventsSink_OnNewDocumentEventHandler OnNewDocument {
            add {
                try {
                    // Enter is inside the try, and Exit in the finally pairs with it, so an
                    // exception from Init or Advise does not leave the instance locked.
                    System.Threading.Monitor.Enter(this);
                    // Lazy setup: the first subscription to any event, or the first after the last
                    // helper was released, finds the connection point before advising.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Advise registers the helper with the connection point and returns the cookie
                    // that Unadvise needs later. If it throws, the helper never reaches the list.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // Only the OnNewDocument field of this helper is set. That is how remove later
                    // tells it apart from helpers added for other events.
                    oSinkHelper.m_OnNewDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    // A null list means nothing was ever advised or everything was already
                    // released, so this remove does nothing, just as it does when no helper
                    // matches.
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Helpers added for other events leave this field null and are skipped
                            // by this check.
                            if ((oSinkHelper.m_OnNewDocumentDelegate != null)) {
                                // Delegate Equals compares target and method, so a newly built
                                // delegate for the same method on the same object matches. Passing
                                // null matches nothing.
                                if (oSinkHelper.m_OnNewDocumentDelegate.Equals(value)) {
                                    // Example: with three helpers and a match at index 1, size is
                                    // 3, so the helper is removed and unadvised and the connection
                                    // point is kept for the other two.
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // size was read before RemoveAt, so size <= 1 means the list
                                    // is now empty. It counts helpers of all events, so the
                                    // connection point stays while any other handler remains.
                                    if ((size <= 1)) {
                                        // IsComObject guards ReleaseComObject, which throws for an
                                        // object that is not a runtime callable wrapper.
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        // Both fields are cleared together, so the next add runs
                                        // Init again and removes do nothing until then.
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    // Only the first matching helper is removed per call. The
                                    // break also stops the loop before the cached size, now one
                                    // too large, could index past the shortened list.
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Same add and remove pattern as the other events, keyed on the helper's
        /// OnInitializeDocument field.
        /// </summary>
        public event ApplicationEventsSink_OnInitializeDocumentEventHandler OnInitializeDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // The check is made on the connection point rather than on the list, because
                    // Init sets both at once.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // One advise per subscribed delegate: with two handlers here and one on
                    // OnNewDocument, three helpers and three cookies are outstanding on the one
                    // connection point.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // The cookie and delegate are both stored on the helper before it joins the
                    // list, so any helper that remove finds has a cookie to unadvise.
                    oSinkHelper.m_OnInitializeDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The count is taken once. The loop never goes on after a removal, so the
                        // cached bound is never used against the shortened list.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnInitializeDocumentDelegate != null)) {
                                if (oSinkHelper.m_OnInitializeDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    // The helper leaves the list before Unadvise is called, so a
                                    // later finalizer pass never unadvises it a second time.
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Handlers for OnOpenDocument are matched by the helper's OnOpenDocument field only.
        /// </summary>
        public event ApplicationEventsSink_OnOpenDocumentEventHandler OnOpenDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Adding after a full release rebuilds the connection point through the weak
                    // container reference, so the container must still be alive at that moment.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // Example: adding handler H here gives a helper with the new cookie, with
                    // m_OnOpenDocumentDelegate set to H and every other delegate field left unset.
                    oSinkHelper.m_OnOpenDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    // A handler that was added to a different event finds no match here, because
                    // only this event's field is compared.
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnOpenDocumentDelegate != null)) {
                                if (oSinkHelper.m_OnOpenDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: when a single OnOpenDocument handler is the only
                                    // subscription, size is 1, so after unadvising, the wrapper is
                                    // released and both fields become null.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Adds and removes for OnSaveDocument follow the shared pattern; only the helper field
        /// differs.
        /// </summary>
        public event ApplicationEventsSink_OnSaveDocumentEventHandler OnSaveDocument {
            add {
                try {
                    // The lock is the instance itself and is shared with every other accessor and
                    // the finalizer, so subscriptions on different events cannot interleave.
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Advise runs while the lock is held, so a concurrent remove cannot see the
                    // list between advising and recording the helper.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnSaveDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // Helpers are scanned in add order, across all events, until the first one
                        // whose OnSaveDocument field matches.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnSaveDocumentDelegate != null)) {
                                // If the same delegate was added twice, the earlier helper is
                                // removed first and the later advise stays active.
                                if (oSinkHelper.m_OnSaveDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // The release is decided by the shared list. A remaining
                                    // helper for any event keeps the connection point alive.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnCloseDocument uses the same per-handler helper scheme, keyed on the OnCloseDocument
        /// field.
        /// </summary>
        public event ApplicationEventsSink_OnCloseDocumentEventHandler OnCloseDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Init also runs here when a prior remove released everything, not only on the
                    // very first add.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // iCookie starts at 0 and is overwritten by Advise. The helper keeps whatever
                    // value the connection point assigned.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnCloseDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // The null check comes before Equals because helpers for other events
                            // hold null in this field.
                            if ((oSinkHelper.m_OnCloseDocumentDelegate != null)) {
                                if (oSinkHelper.m_OnCloseDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: with two helpers, one for this event and one for
                                    // OnQuit, removing this one reads size 2, so the connection
                                    // point stays for the OnQuit helper.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnTerminateDocument handlers are advised and unadvised one helper at a time, like the
        /// other events.
        /// </summary>
        public event ApplicationEventsSink_OnTerminateDocumentEventHandler OnTerminateDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // With no connection point yet, Init runs first so Advise below has a target.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // The delegate is kept only on the helper, which the list references. The list
                    // entry is what lets remove and the finalizer reach the cookie.
                    oSinkHelper.m_OnTerminateDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // An empty list cannot occur here while the list is non-null, because the
                        // last removal sets it to null rather than leaving it empty.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnTerminateDocumentDelegate != null)) {
                                // Matching uses value equality of delegates, not reference
                                // identity of the helper.
                                if (oSinkHelper.m_OnTerminateDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // When this was the sole helper, the release below runs.
                                    // Otherwise only this one advise is dropped.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Handlers for OnActivateDocument are recorded in the shared helper list like every other
        /// event.
        /// </summary>
        public event ApplicationEventsSink_OnActivateDocumentEventHandler OnActivateDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // First add after construction: the field is null, so Init looks up the
                    // connection point and creates the list.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Each successful Advise adds one entry to the list. The list length therefore
                    // equals the number of outstanding cookies held by this provider.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnActivateDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // size counts helpers for every event, not just OnActivateDocument
                        // handlers.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnActivateDocumentDelegate != null)) {
                                // Example: removing handler A when helpers are [OnQuit:B,
                                // OnActivateDocument:A] skips index 0 by its null field and
                                // matches at index 1.
                                if (oSinkHelper.m_OnActivateDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    if ((size <= 1)) {
                                        // The wrapper is released only once the list has just
                                        // become empty, after its last Unadvise.
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnDeactivateDocument follows the shared pattern, keyed on the OnDeactivateDocument
        /// field.
        /// </summary>
        public event ApplicationEventsSink_OnDeactivateDocumentEventHandler OnDeactivateDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // This lazy check is the same in every add accessor, so whichever event is
                    // subscribed first triggers Init.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Advise hands the connection point this helper object; the cookie returned
                    // identifies this advise in later Unadvise calls.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnDeactivateDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Removing before any add, or after everything was released, finds a null list
                    // and returns without touching the connection point.
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnDeactivateDocumentDelegate != null)) {
                                // A delegate that was never added finds no match, and the method
                                // returns with nothing changed.
                                if (oSinkHelper.m_OnDeactivateDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // size was read before removal, so a value of 1 here means the
                                    // removed helper was the last one of any event.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnNewView handlers each get their own helper, like the document events above.
        /// </summary>
        public event ApplicationEventsSink_OnNewViewEventHandler OnNewView {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Whether Init runs depends on the connection point field only; the list is
                    // created alongside it.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // Only m_OnNewViewDelegate is assigned, which is the field remove compares for
                    // this event.
                    oSinkHelper.m_OnNewViewDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The bound is fixed before the loop. It is valid until the single
                        // RemoveAt, after which the loop always breaks.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnNewViewDelegate != null)) {
                                // Equals is called on the stored delegate, so a null argument
                                // compares false rather than throwing.
                                if (oSinkHelper.m_OnNewViewDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // A release here also drops the list, so the finalizer later
                                    // finds a null connection point and does nothing.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnDisplayModeChange uses the shared add and remove scheme, keyed on the
        /// OnDisplayModeChange field.
        /// </summary>
        public event ApplicationEventsSink_OnDisplayModeChangeEventHandler OnDisplayModeChange {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // A null connection point at add time means no helper is advised, so Init can
                    // start the list fresh.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // If Advise throws, the exception leaves the accessor after the finally
                    // releases the lock, and the list is unchanged.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnDisplayModeChangeDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Only helpers with a non-null OnDisplayModeChange field are
                            // candidates for this remove.
                            if ((oSinkHelper.m_OnDisplayModeChangeDelegate != null)) {
                                if (oSinkHelper.m_OnDisplayModeChangeDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: with helpers for OnNewView and OnDisplayModeChange,
                                    // removing the latter reads size 2, so the connection point
                                    // stays.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Handlers for OnCloseView are advised per delegate and matched by the OnCloseView field.
        /// </summary>
        public event ApplicationEventsSink_OnCloseViewEventHandler OnCloseView {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // The lazy lookup happens under the lock, so two threads adding at once do not
                    // both run Init.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // The cookie is specific to this helper's advise; removing another helper
                    // never uses it.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnCloseViewDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnCloseViewDelegate != null)) {
                                // A handler added to both OnCloseView and OnActivateView has two
                                // helpers; this remove only takes the OnCloseView one.
                                if (oSinkHelper.m_OnCloseViewDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // After the last helper is gone, the wrapper's reference is
                                    // released before the field is nulled.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnActivateView follows the same per-handler helper scheme.
        /// </summary>
        public event ApplicationEventsSink_OnActivateViewEventHandler OnActivateView {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Init sets the connection point and the list before Advise below uses both.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // The helper stores this event's delegate only, so one helper never serves two
                    // events.
                    oSinkHelper.m_OnActivateViewDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The loop walks the shared list, so its length includes helpers for every
                        // other event.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnActivateViewDelegate != null)) {
                                if (oSinkHelper.m_OnActivateViewDelegate.Equals(value)) {
                                    // RemoveAt shifts later helpers down by one; the break right
                                    // after means no index is skipped or reread.
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // The connection point is released only when this removal
                                    // emptied the whole list.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnDeactivateView handlers are tracked in the shared list like the others.
        /// </summary>
        public event ApplicationEventsSink_OnDeactivateViewEventHandler OnDeactivateView {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // After a release, adding here finds the field null again and reruns Init.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // The same connection point instance receives every Advise until it is
                    // released.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnDeactivateViewDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Helpers for other events hold null in this field and are passed
                            // over.
                            if ((oSinkHelper.m_OnDeactivateViewDelegate != null)) {
                                if (oSinkHelper.m_OnDeactivateViewDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    // Unadvise takes the cookie saved on the helper at add time,
                                    // which is why the helper must be found before the call.
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: a lone OnDeactivateView helper gives size 1, so
                                    // this removal releases the wrapper and nulls both fields.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnQuit uses the shared pattern, keyed on the OnQuit field.
        /// </summary>
        public event ApplicationEventsSink_OnQuitEventHandler OnQuit {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Init is reached only with the lock held, so the field check and the lookup
                    // act as one step.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Each add grows the list by one helper and the connection point by one
                    // advise, even for a delegate already subscribed.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnQuitDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    // When the list is null, OnQuit handlers cannot be outstanding, so nothing is
                    // done.
                    if ((this.m_aEventSinkHelpers != null)) {
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnQuitDelegate != null)) {
                                // Duplicate OnQuit handlers are removed one per call, earliest
                                // first.
                                if (oSinkHelper.m_OnQuitDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Any other subscription, on any event, keeps the connection
                                    // point held after this removal.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnNewEditObject handlers get one helper each, matched by the OnNewEditObject field.
        /// </summary>
        public event ApplicationEventsSink_OnNewEditObjectEventHandler OnNewEditObject {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // This null test is the only trigger for Init in this accessor.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // The delegate is assigned after Advise succeeds, so a failed Advise leaves no
                    // half-built helper in the list.
                    oSinkHelper.m_OnNewEditObjectDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The count is read under the lock, so no other accessor can change the
                        // list during this scan.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnNewEditObjectDelegate != null)) {
                                // The first matching helper wins, even if a later one holds an
                                // equal delegate.
                                if (oSinkHelper.m_OnNewEditObjectDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // The wrapper is released only when this removal emptied the
                                    // shared list.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnTranslateDocument follows the same scheme, keyed on the OnTranslateDocument field.
        /// </summary>
        public event ApplicationEventsSink_OnTranslateDocumentEventHandler OnTranslateDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // The lookup is deferred to here, so constructing the provider costs no COM
                    // call.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // Only this event's delegate field is filled; remove relies on that to find
                    // the helper.
                    oSinkHelper.m_OnTranslateDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // Helpers from every event are in this list; only those with this event's
                        // field set can match.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnTranslateDocumentDelegate != null)) {
                                if (oSinkHelper.m_OnTranslateDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    // The cookie comes from the matched helper, not from the list
                                    // index.
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: removing one of two OnTranslateDocument handlers
                                    // reads size 2 and keeps the connection point for the other.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnActiveProjectChanged handlers are tracked in the shared list like the others.
        /// </summary>
        public event ApplicationEventsSink_OnActiveProjectChangedEventHandler OnActiveProjectChanged {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // A null field means either no prior add or a full release; Init handles both
                    // the same way.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Advise can be reached only after Init has set the connection point, either
                    // in this call or earlier.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnActiveProjectChangedDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // size reflects the list before this removal; that is the value the
                        // release test below uses.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnActiveProjectChangedDelegate != null)) {
                                // Delegate equality lets a caller remove with a fresh delegate
                                // built from the same method and target.
                                if (oSinkHelper.m_OnActiveProjectChangedDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // The test is made on the pre-removal count: 1 becomes 0 after
                                    // RemoveAt, which triggers the release.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnDocumentChange follows the per-handler helper pattern.
        /// </summary>
        public event ApplicationEventsSink_OnDocumentChangeEventHandler OnDocumentChange {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // This accessor may be the first to run Init, since any event's add can be.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // A helper's delegate field and cookie together let it be found and unadvised
                    // later.
                    oSinkHelper.m_OnDocumentChangeDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // With a null list, the loop and its Unadvise are skipped entirely.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnDocumentChangeDelegate != null)) {
                                // Only one OnDocumentChange helper is removed per call, even if
                                // several hold equal delegates.
                                if (oSinkHelper.m_OnDocumentChangeDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Release of the wrapper and clearing of both fields happen
                                    // together, under the lock.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnReady handlers are advised per delegate, like every other event here.
        /// </summary>
        public event ApplicationEventsSink_OnReadyEventHandler OnReady {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Adding here after all handlers were removed finds the connection point again
                    // through the weak reference.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // Only m_OnReadyDelegate is set, so this helper never matches a remove for
                    // another event.
                    oSinkHelper.m_OnReadyDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The scan covers all helpers, since the list is not split by event.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnReadyDelegate != null)) {
                                // A delegate added to OnReady and removed from OnQuit finds no
                                // match here, so its OnReady helper stays advised.
                                if (oSinkHelper.m_OnReadyDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: helpers [OnReady:R] only, so size is 1 and removing
                                    // R releases everything.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnMigrateDocument uses the shared add and remove scheme, keyed on the OnMigrateDocument
        /// field.
        /// </summary>
        public event ApplicationEventsSink_OnMigrateDocumentEventHandler OnMigrateDocument {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Init needs the container still alive; if it was collected, this add throws.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // The returned cookie is the only record of this advise that Unadvise can use.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnMigrateDocumentDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The count is read after the null check, so it is always taken from a
                        // live list.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnMigrateDocumentDelegate != null)) {
                                // Equal delegates match; a handler removed twice after one add
                                // finds no match the second time and does nothing.
                                if (oSinkHelper.m_OnMigrateDocumentDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Other subscriptions keep the wrapper alive; only emptying
                                    // the list releases it.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnRestart32BitHost follows the per-handler helper scheme like the others.
        /// </summary>
        public event ApplicationEventsSink_OnRestart32BitHostEventHandler OnRestart32BitHost {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // This check lets the first add on any event create the shared state.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    // The helper holds only the OnRestart32BitHost delegate; its other delegate
                    // fields stay null.
                    oSinkHelper.m_OnRestart32BitHostDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // The loop is bounded by the size before removal and exits right after the
                        // one removal.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnRestart32BitHostDelegate != null)) {
                                // Matching checks value equality of delegates, so two delegates
                                // for the same target and method count as one handler.
                                if (oSinkHelper.m_OnRestart32BitHostDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // Example: two OnRestart32BitHost helpers, removing one reads
                                    // size 2, so one advise and the connection point remain.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// OnApplicationOptionChange uses the same pattern, keyed on the OnApplicationOptionChange
        /// field.
        /// </summary>
        public event ApplicationEventsSink_OnApplicationOptionChangeEventHandler OnApplicationOptionChange {
            add {
                try {
                    System.Threading.Monitor.Enter(this);
                    // Like every add accessor, this one runs Init only when no connection point is
                    // held.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    ApplicationEventsSink_SinkHelper oSinkHelper = new ApplicationEventsSink_SinkHelper();
                    int iCookie = 0;
                    // Advise adds one more sink on the shared connection point; every helper stays
                    // advised until its own remove or the finalizer.
                    this.m_ConnectionPoint.Advise(oSinkHelper, out iCookie);
                    oSinkHelper.m_dwCookie = iCookie;
                    oSinkHelper.m_OnApplicationOptionChangeDelegate = value;
                    this.m_aEventSinkHelpers.Add(oSinkHelper);
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove {
                try {
                    System.Threading.Monitor.Enter(this);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // Removal scans the shared list, which may hold helpers for any of the
                        // events above.
                        int size = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; (i < size); i = (i + 1)) {
                            ApplicationEventsSink_SinkHelper oSinkHelper = ((ApplicationEventsSink_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if ((oSinkHelper.m_OnApplicationOptionChangeDelegate != null)) {
                                // A match removes this single helper and stops; duplicates need
                                // further remove calls.
                                if (oSinkHelper.m_OnApplicationOptionChangeDelegate.Equals(value)) {
                                    this.m_aEventSinkHelpers.RemoveAt(i);
                                    this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                                    // The last removal across all events releases the wrapper and
                                    // clears both fields.
                                    if ((size <= 1)) {
                                        if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
                finally {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Only stores the container; no connection point is looked up until the first handler is
        /// added. The cast throws InvalidCastException here if the object does not implement
        /// IConnectionPointContainer.
        /// </summary>
        public ApplicationEventsSink_EventProvider(object container) {
            // trackResurrection false gives a short weak reference, which stops tracking the
            // container once it is finalized.
            this.m_wkConnectionPointContainer = new System.WeakReference(((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container)), false);
        }
        
        /// <summary>
        /// Disconnects every helper still advised, releases the connection point and clears the list.
        /// </summary>
        ~ApplicationEventsSink_EventProvider() {
            // Uses the same instance lock as the accessors, so a teardown reached through Dispose
            // cannot interleave with an add or remove on another thread.
            try {
                System.Threading.Monitor.Enter(this);
                // A null connection point means Init never ran or the last remove already released
                // it. This also makes a second run through Dispose do nothing.
                if ((this.m_ConnectionPoint != null)) {
                    // Every helper still listed, whatever event it was added for, is unadvised
                    // with its own cookie.
                    foreach (ApplicationEventsSink_SinkHelper oSinkHelper in this.m_aEventSinkHelpers) {
                        this.m_ConnectionPoint.Unadvise(oSinkHelper.m_dwCookie);
                    }
                    // The release comes after all Unadvise calls, because those calls go through
                    // this same wrapper.
                    if (System.Runtime.InteropServices.Marshal.IsComObject(this.m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    // Clearing both fields means a later add would run Init again, and a repeated
                    // teardown skips this block.
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Runs the finalizer's teardown at once instead of waiting for the garbage collector.
        /// </summary>
        public void Dispose() {
            // Reflection finds the protected Finalize that this class's destructor declares.
            // DeclaredOnly limits the lookup to this class rather than an inherited Finalize.
            typeof(ApplicationEventsSink_EventProvider).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly).Invoke(this, null);
            // Keeps the garbage collector from running the same teardown again. It comes after
            // Invoke, so if the teardown throws, this call is skipped and the object stays
            // registered for finalization.
            System.GC.SuppressFinalize(this);
        }
    }
}
