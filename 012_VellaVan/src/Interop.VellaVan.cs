/*
 * Bridges COM connection-point events to .NET delegates for the application, setup checklist,
 * purchase and payment event interfaces. Each sink helper implements one event interface. It holds
 * one delegate field per event method plus the cookie COM returned when it was advised, and
 * forwards a call only when that event's delegate is set. Each event provider wraps a
 * connection-point container and looks up its connection point on the first subscription. For
 * every added handler it then creates a separate sink, advises it and keeps it in a list. Removing
 * a handler unadvises its sink, removing the last one releases the connection point so the next
 * add starts over, and all add and remove calls on a provider lock on that provider instance.
 */
namespace VellaVan
{

    using System.Runtime.InteropServices;

    using System;

    public delegate void _IApplicationEvents_OnUnloadPageEventHandler();

    /// <summary>
    /// Handlers receive the page as a 16-bit short, exactly as the sink helper's OnNavigate gets it
    /// from the event source.
    /// </summary>
    public delegate void _IApplicationEvents_OnNavigateEventHandler(short page);

    /// <summary>
    /// Both data and result are by reference, so a handler can replace either one. The sink passes
    /// them on by ref, so the new values reach the COM caller when the call returns.
    /// </summary>
    public delegate void _IApplicationEvents_OnImportPostExEventHandler(int type, ref object data, ref string result);

    /// <summary>
    /// Same as the Ex variant without the data argument; only result can be written back through
    /// the ref parameter.
    /// </summary>
    public delegate void _IApplicationEvents_OnImportPostEventHandler(int type, ref string result);

    public delegate void _IApplicationEvents_OnCompanyCloseEventHandler();
    public delegate void _IApplicationEvents_OnModalRequestEventHandler(int request);

    /// <summary>
    /// The date arrives already converted to a System.DateTime; the sink helper hands it to the
    /// handler unchanged.
    /// </summary>
    public delegate void _IApplicationEvents_OnChangeSystemDateEventHandler(System.DateTime date);

    public delegate void _IApplicationEvents_OnShutdownEventHandler();
    /// <summary>
    /// ClassInterfaceType.None stops a class interface from being generated, so COM sees this sink
    /// only through the event interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IApplicationEvents_SinkHelper : VellaVan._IApplicationEvents
    {
        /// <summary>
        /// One delegate field per event method. A sink made by a provider's add method has only the
        /// field matching that add method set. Calls for the other events find null and do nothing.
        /// </summary>
        public _IApplicationEvents_OnUnloadPageEventHandler m_OnUnloadPageDelegate;
        public _IApplicationEvents_OnNavigateEventHandler m_OnNavigateDelegate;
        public _IApplicationEvents_OnImportPostExEventHandler m_OnImportPostExDelegate;
        public _IApplicationEvents_OnImportPostEventHandler m_OnImportPostDelegate;
        public _IApplicationEvents_OnCompanyCloseEventHandler m_OnCompanyCloseDelegate;
        public _IApplicationEvents_OnModalRequestEventHandler m_OnModalRequestDelegate;
        public _IApplicationEvents_OnChangeSystemDateEventHandler m_OnChangeSystemDateDelegate;
        public _IApplicationEvents_OnShutdownEventHandler m_OnShutdownDelegate;
        /// <summary>
        /// Connection-point cookie from Advise, stored by the provider and handed back to Unadvise
        /// when this sink's handler is removed; 0 until advised.
        /// </summary>
        public int m_dwCookie;

/// <summary>
/// Invoked by the event source through the interface. With no unload-page handler on this sink, the
/// null check turns the call into a no-op.
/// </summary>
public void OnUnloadPage()
        {
            if (m_OnUnloadPageDelegate != null)
            {
                m_OnUnloadPageDelegate();
            }
        }

/// <summary>
/// Forwards the page number only when this sink was created for a navigate handler.
/// </summary>
public void OnNavigate(short page)
        {
            if (m_OnNavigateDelegate != null)
            {
                m_OnNavigateDelegate(page);
            }
        }

/// <summary>
/// Passing data and result by ref through to the handler lets the handler's assignments reach the
/// COM caller. If no handler is set, both values come back as they were passed in.
/// </summary>
public void OnImportPostEx(int type, ref object data, ref string result)
        {
            if (m_OnImportPostExDelegate != null)
            {
                m_OnImportPostExDelegate(type, ref data, ref result);
            }
        }

/// <summary>
/// Like OnImportPostEx without the data argument; result is returned unchanged when no handler is
/// attached.
/// </summary>
public void OnImportPost(int type, ref string result)
        {
            if (m_OnImportPostDelegate != null)
            {
                m_OnImportPostDelegate(type, ref result);
            }
        }

/// <summary>
/// Does nothing unless this sink was advised for a company-close handler.
/// </summary>
public void OnCompanyClose()
        {
            if (m_OnCompanyCloseDelegate != null)
            {
                m_OnCompanyCloseDelegate();
            }
        }

/// <summary>
/// The request code is passed through untouched; interpreting it is up to the handler.
/// </summary>
public void OnModalRequest(int request)
        {
            if (m_OnModalRequestDelegate != null)
            {
                m_OnModalRequestDelegate(request);
            }
        }

/// <summary>
/// Hands the new date to the handler, if this sink carries one.
/// </summary>
public void OnChangeSystemDate(System.DateTime date)
        {
            if (m_OnChangeSystemDateDelegate != null)
            {
                m_OnChangeSystemDateDelegate(date);
            }
        }

/// <summary>
/// Like the other parameterless events, a sink without a shutdown handler ignores the call.
/// </summary>
public void OnShutdown()
        {
            if (m_OnShutdownDelegate != null)
            {
                m_OnShutdownDelegate();
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly, such as the provider's add methods, creates
        /// sinks. The explicit resets match the field defaults: cookie 0 and every delegate null
        /// until the provider fills them in.
        /// </summary>
        internal _IApplicationEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnUnloadPageDelegate = null;
            m_OnNavigateDelegate = null;
            m_OnImportPostExDelegate = null;
            m_OnImportPostDelegate = null;
            m_OnCompanyCloseDelegate = null;
            m_OnModalRequestDelegate = null;
            m_OnChangeSystemDateDelegate = null;
            m_OnShutdownDelegate = null;
        }
    }
    internal sealed partial class _IApplicationEvents_EventProvider : VellaVan._IApplicationEvents_Event, System.IDisposable
    {
        /// <summary>
        /// The object passed to the constructor, viewed as a connection-point container; set once
        /// and used only by Init to find the connection point.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sinks currently advised, one per added handler, in the order they were added. Null until
        /// the first add and again after the last handler is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not initialised. Every add method checks it to decide whether Init must run
        /// first, and the last removal sets it back to null.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the event interface identified by the 16 bytes below
        /// and starts an empty sink list. Callers run it under the provider lock and only while
        /// m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint connectionPoint;
            System.Guid iid;
            // System.Guid's byte-array constructor requires exactly 16 bytes, so the array is
            // sized to match.
            byte[] iidBytes = new byte[16];
            iidBytes[0] = 60;
            iidBytes[1] = 238;
            iidBytes[2] = 62;
            iidBytes[3] = 149;
            iidBytes[4] = 128;
            iidBytes[5] = 154;
            iidBytes[6] = 99;
            iidBytes[7] = 75;
            iidBytes[8] = 148;
            iidBytes[9] = 9;
            iidBytes[10] = 169;
            iidBytes[11] = 217;
            iidBytes[12] = 60;
            iidBytes[13] = 101;
            iidBytes[14] = 70;
            iidBytes[15] = 87;
            // The interface identifier handed to FindConnectionPoint is built from these bytes.
            iid = new System.Guid(iidBytes);
            // The container returns the connection point for that interface through the out
            // parameter. If the container has no such point, the call fails and Init stops before
            // the list is created.
            m_ConnectionPointContainer.FindConnectionPoint(ref iid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            // A fresh list is created on every Init, so sinks from an earlier, fully released
            // connection are never reused.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Subscribes one unload-page handler. Each call advises a new sink, so adding the same
        /// handler twice gives two sinks and two callbacks per event.
        /// </summary>
        public void add_OnUnloadPage(VellaVan._IApplicationEvents_OnUnloadPageEventHandler handler)
        {
            // Every add and remove method locks the same provider instance, so list edits,
            // Advise/Unadvise calls and Init never interleave; the finally block releases the lock
            // even when a COM call throws.
            System.Threading.Monitor.Enter(this);
            try
            {
                // Lazy setup: the first subscription, or the first one after all handlers were
                // removed, finds the connection point.
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // Advise registers the sink with the event source and returns the cookie needed
                // later for Unadvise. If it throws, the sink is never added to the list.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                // The delegate is assigned after Advise, so an event arriving in between reaches
                // this sink with a null field and is ignored.
                sink.m_OnUnloadPageDelegate = handler;
                // Recording the sink is what later lets remove_OnUnloadPage find it by handler and
                // recover its cookie.
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes one unload-page handler by searching the sink list for a sink whose
        /// delegate equals it. Only the first match is removed, so a handler added twice needs two
        /// removals.
        /// </summary>
        public void remove_OnUnloadPage(VellaVan._IApplicationEvents_OnUnloadPageEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // When the list is empty, count is 0, the loop is skipped and nothing happens.
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Delegate equality means the same method on the same target. A freshly
                        // created delegate for the same method and object therefore matches the
                        // one stored at add time.
                        if (((sink.m_OnUnloadPageDelegate != null) 
                                    && sink.m_OnUnloadPageDelegate.Equals(handler)))
                        {
                            // The sink leaves the list before Unadvise. Because the loop breaks
                            // right after a match, the shifted indices are never read.
                            m_aEventSinkHelpers.RemoveAt(index);
                            // The cookie saved at add time tells the connection point which advise
                            // to cancel.
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // count was taken before RemoveAt. A value above 1 means other
                            // sinks are still advised, so the connection point must stay open. For
                            // example, with three helpers, removing one leaves two, and the method
                            // stops here.
                            if ((count > 1))
                            {
                                break;
                            }

                            // Reached only when the removed sink was the last one, count being 1.
                            // The runtime callable wrapper for the connection point is released
                            // here instead of waiting for garbage collection.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            // Clearing both fields returns the provider to its uninitialised
                            // state, so the next add runs Init again.
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        // No match at this index. If the loop ends without a match, the handler
                        // was not subscribed and the list and connection point stay as they are.
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same subscription scheme as add_OnUnloadPage, but the new sink carries only a navigate
        /// handler.
        /// </summary>
        public void add_OnNavigate(VellaVan._IApplicationEvents_OnNavigateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // First navigate subscription, or first after everything was removed, triggers
                // Init.
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // Register first, then attach the handler; a failure here leaves the list
                // untouched.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnNavigateDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first sink whose navigate delegate equals the handler. Sinks created for
        /// other events have this field null and are skipped.
        /// </summary>
        public void remove_OnNavigate(VellaVan._IApplicationEvents_OnNavigateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnNavigateDelegate != null) 
                                    && sink.m_OnNavigateDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // Another advised sink remains when count is above 1. For example,
                            // with a navigate sink and a shutdown sink, removing the navigate one
                            // keeps the connection point open.
                            if ((count > 1))
                            {
                                break;
                            }

                            // The last advised sink is gone, so the connection point is released
                            // and the provider resets.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one extended import handler on its own sink. The handler later receives data
        /// and result by reference through the sink.
        /// </summary>
        public void add_OnImportPostEx(VellaVan._IApplicationEvents_OnImportPostExEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // The cookie from Advise is kept on the sink for the matching Unadvise.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnImportPostExDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches on m_OnImportPostExDelegate only; a handler of the plain import type is a
        /// different delegate type and never matches here.
        /// </summary>
        public void remove_OnImportPostEx(VellaVan._IApplicationEvents_OnImportPostExEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnImportPostExDelegate != null) 
                                    && sink.m_OnImportPostExDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // Keeps the connection point while other sinks remain advised,
                            // whatever events they serve.
                            if ((count > 1))
                            {
                                break;
                            }

                            // Only after the final sink's Unadvise is the connection point
                            // released and both fields cleared.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one plain import handler; the sink forwards type and the ref result to it.
        /// </summary>
        public void add_OnImportPost(VellaVan._IApplicationEvents_OnImportPostEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                // Only the plain import field is set, so the same sink ignores OnImportPostEx
                // calls.
                sink.m_OnImportPostDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Linear search from index 0 through the snapshot count. The first sink whose plain import
        /// delegate equals the handler is unadvised.
        /// </summary>
        public void remove_OnImportPost(VellaVan._IApplicationEvents_OnImportPostEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnImportPostDelegate != null) 
                                    && sink.m_OnImportPostDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            if ((count > 1))
                            {
                                break;
                            }

                            // count of 1 means this removal emptied the list, so the wrapper is
                            // released here.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one company-close handler through a new sink. The shared lock keeps this from
        /// racing a concurrent removal that resets the connection point.
        /// </summary>
        public void add_OnCompanyClose(VellaVan._IApplicationEvents_OnCompanyCloseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // Advise may fail if the event source rejects the sink. The exception propagates,
                // the lock is released in finally, and no partial entry is left in the list.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnCompanyCloseDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribes the first matching company-close handler. If none matches, the loop runs
        /// out at count and nothing changes.
        /// </summary>
        public void remove_OnCompanyClose(VellaVan._IApplicationEvents_OnCompanyCloseEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnCompanyCloseDelegate != null) 
                                    && sink.m_OnCompanyCloseDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            // Unadvise is called with the cookie this particular sink received, so
                            // other subscriptions of the same handler stay advised.
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            if ((count > 1))
                            {
                                break;
                            }

                            // Emptying the list through any event's remove method tears down the
                            // shared connection point.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one modal-request handler; the integer request is passed through by the sink
        /// unchanged.
        /// </summary>
        public void add_OnModalRequest(VellaVan._IApplicationEvents_OnModalRequestEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // Each handler gets its own cookie. Three modal-request handlers mean three
                // advises and three callbacks per event from the source.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnModalRequestDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one modal-request subscription. Other events' sinks stay advised because only
        /// this field is compared.
        /// </summary>
        public void remove_OnModalRequest(VellaVan._IApplicationEvents_OnModalRequestEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnModalRequestDelegate != null) 
                                    && sink.m_OnModalRequestDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // With count 4, for instance, three sinks remain, so the method exits
                            // after the Unadvise.
                            if ((count > 1))
                            {
                                break;
                            }

                            // Last sink removed: release the connection point and clear the list
                            // so a later add starts fresh.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one system-date handler; the sink forwards the DateTime it receives.
        /// </summary>
        public void add_OnChangeSystemDate(VellaVan._IApplicationEvents_OnChangeSystemDateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // The sink must be registered before its cookie is known, which is why the cookie
                // is copied on the following line.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnChangeSystemDateDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Finds the first sink whose date-change delegate equals the handler and unadvises it.
        /// </summary>
        public void remove_OnChangeSystemDate(VellaVan._IApplicationEvents_OnChangeSystemDateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnChangeSystemDateDelegate != null) 
                                    && sink.m_OnChangeSystemDateDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // More than one sink before removal means the connection is still in
                            // use by others.
                            if ((count > 1))
                            {
                                break;
                            }

                            // Releasing here and nulling the fields below make the next add call
                            // Init.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one shutdown handler; like the others, it takes the provider lock and
        /// initialises lazily.
        /// </summary>
        public void add_OnShutdown(VellaVan._IApplicationEvents_OnShutdownEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IApplicationEvents_SinkHelper sink = new VellaVan._IApplicationEvents_SinkHelper();
                int cookie = 0;
                // Advise is what makes the event source call the sink's OnShutdown.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnShutdownDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first sink carrying an equal shutdown handler; a handler never added leaves
        /// everything untouched.
        /// </summary>
        public void remove_OnShutdown(VellaVan._IApplicationEvents_OnShutdownEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IApplicationEvents_SinkHelper sink = ((VellaVan._IApplicationEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnShutdownDelegate != null) 
                                    && sink.m_OnShutdownDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // Stops after one removal while other sinks are still advised.
                            if ((count > 1))
                            {
                                break;
                            }

                            // The final removal releases the connection point and clears both
                            // fields.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Stores the container only; no COM call happens until the first handler is added. A
        /// container that does not implement UCOMIConnectionPointContainer makes the cast throw
        /// InvalidCastException.
        /// </summary>
        public _IApplicationEvents_EventProvider(object container) : 
                base()
        {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.UCOMIConnectionPointContainer)(container));
        }

        /// <summary>
        /// Runs the finalization logic directly, then tells the runtime not to call the finalizer
        /// later, so that logic does not run a second time during garbage collection.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Handlers receive the checklist item value passed to OnCloseWindow.
    /// </summary>
    public delegate void _ISetupCheckListEvents_OnCloseWindowEventHandler(VellaVan.SetupCheckListItems item);
    /// <summary>
    /// As with the application sink, COM sees only the implemented event interface, not a class
    /// interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _ISetupCheckListEvents_SinkHelper : VellaVan._ISetupCheckListEvents
    {
        /// <summary>
        /// The sink's only delegate, set by add_OnCloseWindow after Advise; a null value makes
        /// OnCloseWindow a no-op.
        /// </summary>
        public VellaVan._ISetupCheckListEvents_OnCloseWindowEventHandler m_OnCloseWindowDelegate;
        /// <summary>
        /// Cookie from Advise, needed by remove_OnCloseWindow to Unadvise this sink.
        /// </summary>
        public int m_dwCookie;

/// <summary>
/// Forwards the item to the handler if one is attached.
/// </summary>
public void OnCloseWindow(VellaVan.SetupCheckListItems item)
        {
            if (m_OnCloseWindowDelegate != null)
            {
                m_OnCloseWindowDelegate(item);
            }
        }

        /// <summary>
        /// Internal constructor; the provider creates the sink and fills in the cookie and delegate
        /// afterwards.
        /// </summary>
        internal _ISetupCheckListEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnCloseWindowDelegate = null;
        }
    }
    internal sealed partial class _ISetupCheckListEvents_EventProvider : VellaVan._ISetupCheckListEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Set once by the constructor and read only in Init.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One entry per subscribed close-window handler. Null before the first add and after the
        /// last removal.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// A null value is the signal for add_OnCloseWindow to run Init.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the checklist event connection point and starts an empty sink list. It runs only
        /// under the lock and only when the connection point is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint connectionPoint;
            System.Guid iid;
            byte[] iidBytes = new byte[16];
            iidBytes[0] = 84;
            iidBytes[1] = 154;
            iidBytes[2] = 218;
            iidBytes[3] = 36;
            iidBytes[4] = 244;
            iidBytes[5] = 246;
            iidBytes[6] = 57;
            iidBytes[7] = 76;
            iidBytes[8] = 163;
            iidBytes[9] = 97;
            iidBytes[10] = 33;
            iidBytes[11] = 129;
            iidBytes[12] = 86;
            iidBytes[13] = 82;
            iidBytes[14] = 81;
            iidBytes[15] = 231;
            // Builds the interface identifier from the 16 bytes above; the byte-array Guid
            // constructor needs exactly that length.
            iid = new System.Guid(iidBytes);
            // Fails through the COM call if the container exposes no connection point for this
            // identifier; the list is then not created.
            m_ConnectionPointContainer.FindConnectionPoint(ref iid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call advises a separate sink, so one close-window event invokes every added handler
        /// once per time it was added.
        /// </summary>
        public void add_OnCloseWindow(VellaVan._ISetupCheckListEvents_OnCloseWindowEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._ISetupCheckListEvents_SinkHelper sink = new VellaVan._ISetupCheckListEvents_SinkHelper();
                int cookie = 0;
                // If Advise throws, the finally block still releases the lock and the sink is
                // discarded.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                // Assigned after Advise, so an event that arrives before this line finds no
                // handler.
                sink.m_OnCloseWindowDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first sink whose close-window delegate equals the handler, comparing method
        /// and target.
        /// </summary>
        public void remove_OnCloseWindow(VellaVan._ISetupCheckListEvents_OnCloseWindowEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._ISetupCheckListEvents_SinkHelper sink = ((VellaVan._ISetupCheckListEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnCloseWindowDelegate != null) 
                                    && sink.m_OnCloseWindowDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // Other close-window sinks remain advised, so the connection point
                            // stays.
                            if ((count > 1))
                            {
                                break;
                            }

                            // The removed sink was the only one; release the connection point and
                            // reset the provider.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Stores the container; the connection point is looked up lazily by the first add.
        /// </summary>
        public _ISetupCheckListEvents_EventProvider(object container) : 
                base()
        {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.UCOMIConnectionPointContainer)(container));
        }

        /// <summary>
        /// Finalization runs here at most once, because the finalizer is suppressed right after.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// The deleted item arrives as a plain object; its actual type depends on the event source.
    /// </summary>
    public delegate void _IPurchaseEventSinkEvents_OnDeleteEventHandler(System.Object item);

    public delegate void _IPurchaseEventSinkEvents_OnUpdateEventHandler(System.Object item);

    /// <summary>
    /// Create, update and delete handlers share the same object-parameter shape.
    /// </summary>
    public delegate void _IPurchaseEventSinkEvents_OnCreateEventHandler(System.Object item);
    /// <summary>
    /// No class interface is exposed; COM calls the sink only through the purchase event interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IPurchaseEventSinkEvents_SinkHelper : VellaVan._IPurchaseEventSinkEvents
    {
        /// <summary>
        /// Each field matches one event method; a sink built by the provider has just one set.
        /// </summary>
        public _IPurchaseEventSinkEvents_OnDeleteEventHandler m_OnDeleteDelegate;
        public _IPurchaseEventSinkEvents_OnUpdateEventHandler m_OnUpdateDelegate;
        public _IPurchaseEventSinkEvents_OnCreateEventHandler m_OnCreateDelegate;
        /// <summary>
        /// Stores the Advise cookie used on removal.
        /// </summary>
        public int m_dwCookie;

/// <summary>
/// Forwards the item only when this sink carries a delete handler.
/// </summary>
public void OnDelete(System.Object item)
        {
            if (m_OnDeleteDelegate != null)
            {
                m_OnDeleteDelegate(item);
            }
        }

/// <summary>
/// Forwards the item only when this sink carries an update handler.
/// </summary>
public void OnUpdate(System.Object item)
        {
            if (m_OnUpdateDelegate != null)
            {
                m_OnUpdateDelegate(item);
            }
        }

/// <summary>
/// Forwards the item only when this sink carries a create handler.
/// </summary>
public void OnCreate(System.Object item)
        {
            if (m_OnCreateDelegate != null)
            {
                m_OnCreateDelegate(item);
            }
        }

        /// <summary>
        /// Starts with no handlers and cookie 0 until the provider advises the sink.
        /// </summary>
        internal _IPurchaseEventSinkEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnDeleteDelegate = null;
            m_OnUpdateDelegate = null;
            m_OnCreateDelegate = null;
        }
    }
    internal sealed partial class _IPurchaseEventSinkEvents_EventProvider : VellaVan._IPurchaseEventSinkEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Container given to the constructor; queried only by Init.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds every advised purchase sink, whichever of the three events it serves.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Shared by all three events. Removing the last sink of any kind releases it.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the purchase event connection point and resets the sink list. Its callers invoke
        /// it under the lock when no connection point is held.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint connectionPoint;
            System.Guid iid;
            byte[] iidBytes = new byte[16];
            iidBytes[0] = 160;
            iidBytes[1] = 201;
            iidBytes[2] = 149;
            iidBytes[3] = 154;
            iidBytes[4] = 205;
            iidBytes[5] = 182;
            iidBytes[6] = 106;
            iidBytes[7] = 79;
            iidBytes[8] = 138;
            iidBytes[9] = 190;
            iidBytes[10] = 62;
            iidBytes[11] = 209;
            iidBytes[12] = 169;
            iidBytes[13] = 63;
            iidBytes[14] = 79;
            iidBytes[15] = 19;
            // Converts the 16 bytes above into the interface identifier passed to
            // FindConnectionPoint.
            iid = new System.Guid(iidBytes);
            // Returns the connection point through the out parameter, or fails with the COM error.
            m_ConnectionPointContainer.FindConnectionPoint(ref iid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Subscribes one delete handler with its own sink and cookie.
        /// </summary>
        public void add_OnDelete(VellaVan._IPurchaseEventSinkEvents_OnDeleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IPurchaseEventSinkEvents_SinkHelper sink = new VellaVan._IPurchaseEventSinkEvents_SinkHelper();
                int cookie = 0;
                // Registration happens before the handler is attached, and the cookie is recorded
                // before the sink enters the list.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnDeleteDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first sink whose delete delegate equals the handler; update and create sinks
        /// are skipped.
        /// </summary>
        public void remove_OnDelete(VellaVan._IPurchaseEventSinkEvents_OnDeleteEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IPurchaseEventSinkEvents_SinkHelper sink = ((VellaVan._IPurchaseEventSinkEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnDeleteDelegate != null) 
                                    && sink.m_OnDeleteDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // Any other remaining sink, of any purchase event, keeps the
                            // connection point alive.
                            if ((count > 1))
                            {
                                break;
                            }

                            // Reached only when this removal emptied the list.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one update handler on a fresh sink.
        /// </summary>
        public void add_OnUpdate(VellaVan._IPurchaseEventSinkEvents_OnUpdateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IPurchaseEventSinkEvents_SinkHelper sink = new VellaVan._IPurchaseEventSinkEvents_SinkHelper();
                int cookie = 0;
                // A failed Advise leaves the list unchanged.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Searches for the first sink carrying an equal update handler and unadvises it.
        /// </summary>
        public void remove_OnUpdate(VellaVan._IPurchaseEventSinkEvents_OnUpdateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IPurchaseEventSinkEvents_SinkHelper sink = ((VellaVan._IPurchaseEventSinkEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnUpdateDelegate != null) 
                                    && sink.m_OnUpdateDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            if ((count > 1))
                            {
                                break;
                            }

                            // Last remaining sink removed, so the wrapper is released and the
                            // fields cleared.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes one create handler; the first subscription runs Init.
        /// </summary>
        public void add_OnCreate(VellaVan._IPurchaseEventSinkEvents_OnCreateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    Init();
                }
                VellaVan._IPurchaseEventSinkEvents_SinkHelper sink = new VellaVan._IPurchaseEventSinkEvents_SinkHelper();
                int cookie = 0;
                // Cookie from Advise is copied onto the sink on the next line.
                m_ConnectionPoint.Advise(sink, out cookie);
                sink.m_dwCookie = cookie;
                sink.m_OnCreateDelegate = handler;
                m_aEventSinkHelpers.Add(sink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one create subscription; a handler that was never added leaves everything as it
        /// was.
        /// </summary>
        public void remove_OnCreate(VellaVan._IPurchaseEventSinkEvents_OnCreateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int count = m_aEventSinkHelpers.Count;
                int index = 0;
                if ((0 < count))
                {
                    do
                    {
                        VellaVan._IPurchaseEventSinkEvents_SinkHelper sink = ((VellaVan._IPurchaseEventSinkEvents_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((sink.m_OnCreateDelegate != null) 
                                    && sink.m_OnCreateDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                            // For example, one create sink plus one delete sink gives count 2, so
                            // the connection stays after this removal.
                            if ((count > 1))
                            {
                                break;
                            }

                            // Release and reset, so the next add of any purchase event
                            // reinitialises.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }

                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Keeps the container for later; no connection-point lookup happens here.
        /// </summary>
        public _IPurchaseEventSinkEvents_EventProvider(object container) : 
                base()
        {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.UCOMIConnectionPointContainer)(container));
        }

        /// <summary>
        /// Calls the finalization logic directly and then suppresses the runtime finalizer so it is
        /// not repeated.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Handlers for voided payments receive the item as a plain object.
    /// </summary>
    public delegate void _IPaymentEventSinkEvents_OnVoidEventHandler(System.Object item);

    public delegate void _IPaymentEventSinkEvents_OnDeleteEventHandler(System.Object item);

    public delegate void _IPaymentEventSinkEvents_OnUpdateEventHandler(System.Object item);

    /// <summary>
    /// Same object-parameter shape as the void, delete and update handlers.
    /// </summary>
    public delegate void _IPaymentEventSinkEvents_OnCreateEventHandler(System.Object item);
    /// <summary>
    /// COM sees this sink only through the payment event interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _IPaymentEventSinkEvents_SinkHelper : VellaVan._IPaymentEventSinkEvents
    {
        /// <summary>
        /// One delegate per payment event. Any left null makes the matching method a no-op.
        /// </summary>
        public _IPaymentEventSinkEvents_OnVoidEventHandler m_OnVoidDelegate;
        public _IPaymentEventSinkEvents_OnDeleteEventHandler m_OnDeleteDelegate;
        public _IPaymentEventSinkEvents_OnUpdateEventHandler m_OnUpdateDelegate;
        public _IPaymentEventSinkEvents_OnCreateEventHandler m_OnCreateDelegate;
        /// <summary>
        /// Holds the cookie returned when this sink is advised.
        /// </summary>
        public int m_dwCookie;

/// <summary>
/// Forwards a voided item only when a void handler is attached.
/// </summary>
public void OnVoid(System.Object item)
        {
            if (m_OnVoidDelegate != null)
            {
                m_OnVoidDelegate(item);
            }
        }

/// <summary>
/// Forwards a deleted item only when a delete handler is attached.
/// </summary>
public void OnDelete(System.Object item)
        {
            if (m_OnDeleteDelegate != null)
            {
                m_OnDeleteDelegate(item);
            }
        }

/// <summary>
/// Forwards an updated item only when an update handler is attached.
/// </summary>
public void OnUpdate(System.Object item)
        {
            if (m_OnUpdateDelegate != null)
            {
                m_OnUpdateDelegate(item);
            }
        }

/// <summary>
/// Forwards a created item only when a create handler is attached.
/// </summary>
public void OnCreate(System.Object item)
        {
            if (m_OnCreateDelegate != null)
            {
                m_OnCreateDelegate(item);
            }
        }

        /// <summary>
        /// Internal constructor starting with cookie 0 and every handler null.
        /// </summary>
        internal _IPaymentEventSinkEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnVoidDelegate = null;
            m_OnDeleteDelegate = null;
            m_OnUpdateDelegate = null;
            m_OnCreateDelegate = null;
        }
    }
}
