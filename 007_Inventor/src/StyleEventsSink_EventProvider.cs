/*
 * Turns .NET event add and remove calls for five style events into COM connection point
 * subscriptions on a source object held only through a weak reference. An add connects lazily
 * through Init, creates a StyleEventsSink_SinkHelper, advises the connection point with it, and
 * keeps the helper and its cookie in a shared list. A remove unadvises the first helper whose
 * matching delegate equals the handler. If that helper was the only one, the remove also releases
 * the connection point, so the next add reconnects. The finalizer, which Dispose also runs,
 * unadvises the rest, and every one of these methods locks on the provider instance.
 */
namespace Inventor
{
    /// <summary>
    /// Implements StyleEventsSink_Event through the add_ and remove_ methods below. IDisposable
    /// lets callers disconnect everything without waiting for the finalizer.
    /// </summary>
    internal sealed class StyleEventsSink_EventProvider : StyleEventsSink_Event, System.IDisposable
    {
        /// <summary>
        /// Each call advises a separate helper, so adding the same handler twice creates two COM
        /// connections and the handler runs twice per event. A single remove then drops only one of
        /// them.
        /// </summary>
        public void add_OnDelete(StyleEventsSink_OnDeleteEventHandler value)
        {
            lock (this)
            {
                // Connects on the first add, and again after the last remove or Dispose has set
                // m_ConnectionPoint back to null. Init also creates the list that the Add call
                // below needs.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // SinkHelper object that wraps the delegate
                StyleEventsSink_SinkHelper sh = new StyleEventsSink_SinkHelper();
                int cookie = 0;
                // Advise returns the cookie that identifies this helper's connection. It is kept
                // on the helper because remove and the finalizer pass it to Unadvise.
                this.m_ConnectionPoint.Advise(sh, out cookie);
                sh.m_dwCookie = cookie;
                sh.m_OnDeleteDelegate = value;
                // If Advise throws, this line is never reached, so the list holds only helpers
                // that were actually advised.
                m_aEventSinkHelpers.Add(sh);
            }
        }


        /// <summary>
        /// Does nothing when no handler was ever added, after the last one was removed, or when no
        /// helper matches. Because of the break, only the first matching helper is removed.
        /// </summary>
        public void remove_OnDelete(StyleEventsSink_OnDeleteEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // size is the count before removal. The loop breaks right after RemoveAt, so
                    // the shifted indices are never read.
                    int size = this.m_aEventSinkHelpers.Count;

                    for (int i = 0; i < size; i += 1)
                    {
                        StyleEventsSink_SinkHelper sh = (StyleEventsSink_SinkHelper)m_aEventSinkHelpers[i];
                        // Delegate Equals compares target and method (and, for multicast
                        // delegates, the whole invocation list). A new delegate built from the
                        // same instance method therefore matches one added earlier.
                        if ((sh.m_OnDeleteDelegate != null) && sh.m_OnDeleteDelegate.Equals(value))
                        {
                            // The helper leaves the list before Unadvise, so if Unadvise throws,
                            // the finalizer will not try that cookie again.
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sh.m_dwCookie);
                            // size == 1 means the list held only this helper, which is now
                            // removed. For example, add A, add B, then remove A leaves size at 2
                            // and the connection open. A later remove B sees size 1 and tears the
                            // connection down.
                            if (size == 1)
                            {
                                // ReleaseComObject applies only to a runtime callable wrapper,
                                // hence the IsComObject check. Nulling both fields makes the next
                                // add go through Init again.
                                if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same steps as add_OnDelete, storing the handler in m_OnNewStyleDelegate. One connection
        /// point serves every helper, whichever event it carries.
        /// </summary>
        public void add_OnNewStyle(StyleEventsSink_OnNewStyleEventHandler value)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // SinkHelper object that wraps the delegate
                StyleEventsSink_SinkHelper sh = new StyleEventsSink_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sh, out cookie);
                sh.m_dwCookie = cookie;
                sh.m_OnNewStyleDelegate = value;
                m_aEventSinkHelpers.Add(sh);
            }
        }


        /// <summary>
        /// Looks only at m_OnNewStyleDelegate, so a handler added for a different event on this
        /// provider never matches here.
        /// </summary>
        public void remove_OnNewStyle(StyleEventsSink_OnNewStyleEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int size = this.m_aEventSinkHelpers.Count;

                    for (int i = 0; i < size; i += 1)
                    {
                        StyleEventsSink_SinkHelper sh = (StyleEventsSink_SinkHelper)m_aEventSinkHelpers[i];
                        if ((sh.m_OnNewStyleDelegate != null) && sh.m_OnNewStyleDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sh.m_dwCookie);
                            if (size == 1)
                            {
                                if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        public void add_OnActivateStyle(StyleEventsSink_OnActivateStyleEventHandler value)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // SinkHelper object that wraps the delegate
                StyleEventsSink_SinkHelper sh = new StyleEventsSink_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sh, out cookie);
                sh.m_dwCookie = cookie;
                sh.m_OnActivateStyleDelegate = value;
                m_aEventSinkHelpers.Add(sh);
            }
        }


        public void remove_OnActivateStyle(StyleEventsSink_OnActivateStyleEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int size = this.m_aEventSinkHelpers.Count;

                    for (int i = 0; i < size; i += 1)
                    {
                        StyleEventsSink_SinkHelper sh = (StyleEventsSink_SinkHelper)m_aEventSinkHelpers[i];
                        if ((sh.m_OnActivateStyleDelegate != null) && sh.m_OnActivateStyleDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sh.m_dwCookie);
                            if (size == 1)
                            {
                                if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        public void add_OnStyleChange(StyleEventsSink_OnStyleChangeEventHandler value)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // SinkHelper object that wraps the delegate
                StyleEventsSink_SinkHelper sh = new StyleEventsSink_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sh, out cookie);
                sh.m_dwCookie = cookie;
                sh.m_OnStyleChangeDelegate = value;
                m_aEventSinkHelpers.Add(sh);
            }
        }


        public void remove_OnStyleChange(StyleEventsSink_OnStyleChangeEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int size = this.m_aEventSinkHelpers.Count;

                    for (int i = 0; i < size; i += 1)
                    {
                        StyleEventsSink_SinkHelper sh = (StyleEventsSink_SinkHelper)m_aEventSinkHelpers[i];
                        if ((sh.m_OnStyleChangeDelegate != null) && sh.m_OnStyleChangeDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sh.m_dwCookie);
                            if (size == 1)
                            {
                                if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        public void add_OnMigrateStyleLibrary(StyleEventsSink_OnMigrateStyleLibraryEventHandler value)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // SinkHelper object that wraps the delegate
                StyleEventsSink_SinkHelper sh = new StyleEventsSink_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sh, out cookie);
                sh.m_dwCookie = cookie;
                sh.m_OnMigrateStyleLibraryDelegate = value;
                m_aEventSinkHelpers.Add(sh);
            }
        }


        /// <summary>
        /// size counts helpers of all five events, so only the last remove across every event
        /// closes the shared connection.
        /// </summary>
        public void remove_OnMigrateStyleLibrary(StyleEventsSink_OnMigrateStyleLibraryEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int size = this.m_aEventSinkHelpers.Count;

                    for (int i = 0; i < size; i += 1)
                    {
                        StyleEventsSink_SinkHelper sh = (StyleEventsSink_SinkHelper)m_aEventSinkHelpers[i];
                        if ((sh.m_OnMigrateStyleLibraryDelegate != null) && sh.m_OnMigrateStyleLibraryDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sh.m_dwCookie);
                            if (size == 1)
                            {
                                if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Keeps only a weak reference with trackResurrection false, so the provider does not keep
        /// the source object alive. The cast throws InvalidCastException at once if
        /// underlyingObject is not an IConnectionPointContainer.
        /// </summary>
        public StyleEventsSink_EventProvider(object underlyingObject) 
        {
            this.m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)underlyingObject, false);
        }

        /// <summary>
        /// Disconnects every helper still advised, releases the connection point and clears the list.
        /// </summary>
        ~StyleEventsSink_EventProvider()
        {
            // m_ConnectionPoint is null before the first add and after the last remove, so
            // finalizing then does nothing. A second run after Dispose also falls through.
            lock (this)
            {
                if (this.m_ConnectionPoint != null)
                {
                    // The list is non-null here because Init and every teardown set it together
                    // with m_ConnectionPoint.
                    foreach (StyleEventsSink_SinkHelper sh in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(sh.m_dwCookie);
                    }
                    if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }

        /// <summary>
        /// Runs the finalizer body through reflection, which finds it under the name Finalize.
        /// SuppressFinalize then keeps the garbage collector from running it again.
        /// </summary>
        public void Dispose() 
        {
            typeof(StyleEventsSink_EventProvider).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Not kept alive by this provider; Init reads its Target each time it connects.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Holds one helper per add call, across all five events, and is null exactly when
        /// m_ConnectionPoint is null.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the event interface identified by the GUID and starts
        /// an empty helper list. Once the source object has been collected, Target is null and the
        /// FindConnectionPoint call throws NullReferenceException.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            // The 16 bytes go to the Guid byte-array constructor and serve only as the interface
            // identifier passed to FindConnectionPoint.
            System.Guid tmpEventGuid = new System.Guid(new byte[] { 0xCF, 0x71, 0x20, 0xA5, 0x9F, 0xBF, 0xBA, 0x45, 0xA7, 0xD5, 0xE5, 0xAA, 0xA2, 0x68, 0x2B, 0x4D });

            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(this.m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref tmpEventGuid, out tmpConnectionPoint);
            m_ConnectionPoint = tmpConnectionPoint;
            // Each connect starts a fresh list, so helpers from an earlier connection are never
            // carried over.
            m_aEventSinkHelpers = new System.Collections.ArrayList();

        }
    }
}
