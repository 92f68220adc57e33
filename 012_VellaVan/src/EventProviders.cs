/*
 * Implements the managed events of three COM source interfaces on their event provider types and
 * tears down their connections. Each explicit event forwards subscribe and unsubscribe to an add_
 * or remove_ method of the same provider. Each Finalize holds the provider's own monitor while it
 * unadvises the cookie of every sink helper still listed, releases the connection point and clears
 * both fields. A later call then finds nothing to do. All three providers follow the same pattern
 * and differ only in their event and sink helper types.
 */
namespace VellaVan
{
    using System.Runtime.InteropServices;
    using System.Threading;

    // The events of the providers, each handed to its add_/remove_ method; Finalize unadvises every sink left.
    internal sealed partial class _IApplicationEvents_EventProvider
    {
        /// <summary>
        /// These are explicit interface implementations, so the events can be reached only through
        /// _IApplicationEvents_Event, for example after a cast of the coclass object. A += on the
        /// event calls add_OnShutdown with the handler, and a -= calls remove_OnShutdown.
        /// </summary>
        event _IApplicationEvents_OnShutdownEventHandler _IApplicationEvents_Event.OnShutdown { add { add_OnShutdown(value); } remove { remove_OnShutdown(value); } }
        event _IApplicationEvents_OnChangeSystemDateEventHandler _IApplicationEvents_Event.OnChangeSystemDate { add { add_OnChangeSystemDate(value); } remove { remove_OnChangeSystemDate(value); } }
        event _IApplicationEvents_OnModalRequestEventHandler _IApplicationEvents_Event.OnModalRequest { add { add_OnModalRequest(value); } remove { remove_OnModalRequest(value); } }
        event _IApplicationEvents_OnCompanyCloseEventHandler _IApplicationEvents_Event.OnCompanyClose { add { add_OnCompanyClose(value); } remove { remove_OnCompanyClose(value); } }
        event _IApplicationEvents_OnImportPostEventHandler _IApplicationEvents_Event.OnImportPost { add { add_OnImportPost(value); } remove { remove_OnImportPost(value); } }
        event _IApplicationEvents_OnImportPostExEventHandler _IApplicationEvents_Event.OnImportPostEx { add { add_OnImportPostEx(value); } remove { remove_OnImportPostEx(value); } }
        event _IApplicationEvents_OnNavigateEventHandler _IApplicationEvents_Event.OnNavigate { add { add_OnNavigate(value); } remove { remove_OnNavigate(value); } }
        event _IApplicationEvents_OnUnloadPageEventHandler _IApplicationEvents_Event.OnUnloadPage { add { add_OnUnloadPage(value); } remove { remove_OnUnloadPage(value); } }

        /// <summary>
        /// Runs the teardown for this provider.
        /// </summary>
        private void Finalize()
        {
            // Locks the provider instance itself, so the list and the connection point are not
            // torn down while other code holding the same monitor is using them.
            Monitor.Enter(this);
            try
            {
                // A null connection point means no connection was made, or that this teardown
                // already ran; in both cases nothing is left to release.
                if (m_ConnectionPoint == null) return;
                // Each sink was registered under its own cookie. If an Unadvise throws, the sinks
                // after it stay advised and both fields keep their values.
                foreach (_IApplicationEvents_SinkHelper sink in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                // This releases the runtime wrapper's reference on the connection point only after
                // all sinks have been unadvised through it.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // Clearing both fields makes a repeated call return at the null check.
                m_aEventSinkHelpers = null;
            }
            finally
            {
                // The lock is released in finally, so it is freed after the early return and after
                // an exception from Unadvise or the release.
                Monitor.Exit(this);
            }
        }
    }

    internal sealed partial class _ISetupCheckListEvents_EventProvider
    {
        event _ISetupCheckListEvents_OnCloseWindowEventHandler _ISetupCheckListEvents_Event.OnCloseWindow { add { add_OnCloseWindow(value); } remove { remove_OnCloseWindow(value); } }

        /// <summary>
        /// Same teardown as the application provider, but over _ISetupCheckListEvents_SinkHelper
        /// objects.
        /// </summary>
        private void Finalize()
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null) return;
                foreach (_ISetupCheckListEvents_SinkHelper sink in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }

    internal sealed partial class _IPurchaseEventSinkEvents_EventProvider
    {
        event _IPurchaseEventSinkEvents_OnCreateEventHandler _IPurchaseEventSinkEvents_Event.OnCreate { add { add_OnCreate(value); } remove { remove_OnCreate(value); } }
        event _IPurchaseEventSinkEvents_OnUpdateEventHandler _IPurchaseEventSinkEvents_Event.OnUpdate { add { add_OnUpdate(value); } remove { remove_OnUpdate(value); } }
        event _IPurchaseEventSinkEvents_OnDeleteEventHandler _IPurchaseEventSinkEvents_Event.OnDelete { add { add_OnDelete(value); } remove { remove_OnDelete(value); } }

        /// <summary>
        /// Same teardown again, for the purchase event sinks.
        /// </summary>
        private void Finalize()
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null) return;
                foreach (_IPurchaseEventSinkEvents_SinkHelper sink in m_aEventSinkHelpers) m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }
}
