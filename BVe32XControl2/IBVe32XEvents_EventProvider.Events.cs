/*
 * Connects the event interface to the provider's add_ and remove_ methods and tears down the
 * provider's connections to the control. Each interface event is implemented explicitly and only
 * forwards to those methods. Finalize reads two fields, m_ConnectionPoint and m_aEventSinkHelpers,
 * under a lock on the provider object.
 */
namespace BVe32XControl2
{
    /// <summary>
    /// The provider's events, each kept by its add_ and remove_ methods.
    /// </summary>
    internal sealed partial class IBVe32XEvents_EventProvider
    {
        /// <summary>
        /// Explicit implementation makes these events reachable only through an IBVe32XEvents_Event
        /// reference. Each accessor passes the handler on unchanged, so adding and removing follow
        /// whatever add_ and remove_ decide.
        /// </summary>
        event IBVe32XEvents_OnHchangedEventHandler IBVe32XEvents_Event.OnHchanged { add { add_OnHchanged(value); } remove { remove_OnHchanged(value); } }
        event IBVe32XEvents_OnAchangedEventHandler IBVe32XEvents_Event.OnAchanged { add { add_OnAchanged(value); } remove { remove_OnAchanged(value); } }
        event IBVe32XEvents_OnIDChangedEventHandler IBVe32XEvents_Event.OnIDChanged { add { add_OnIDChanged(value); } remove { remove_OnIDChanged(value); } }
        event IBVe32XEvents_OnBrowsedEventHandler IBVe32XEvents_Event.OnBrowsed { add { add_OnBrowsed(value); } remove { remove_OnBrowsed(value); } }
        event IBVe32XEvents_OnSelectedEventHandler IBVe32XEvents_Event.OnSelected { add { add_OnSelected(value); } remove { remove_OnSelected(value); } }
        event IBVe32XEvents_OnSiteLoadedEventHandler IBVe32XEvents_Event.OnSiteLoaded { add { add_OnSiteLoaded(value); } remove { remove_OnSiteLoaded(value); } }
        event IBVe32XEvents_OnSiteSavedEventHandler IBVe32XEvents_Event.OnSiteSaved { add { add_OnSiteSaved(value); } remove { remove_OnSiteSaved(value); } }
        event IBVe32XEvents_OnEditedEventHandler IBVe32XEvents_Event.OnEdited { add { add_OnEdited(value); } remove { remove_OnEdited(value); } }
        event IBVe32XEvents_OnCalculatedEventHandler IBVe32XEvents_Event.OnCalculated { add { add_OnCalculated(value); } remove { remove_OnCalculated(value); } }
        event IBVe32XEvents_OnOptionsSetEventHandler IBVe32XEvents_Event.OnOptionsSet { add { add_OnOptionsSet(value); } remove { remove_OnOptionsSet(value); } }
        event IBVe32XEvents_OnSiteBuiltEventHandler IBVe32XEvents_Event.OnSiteBuilt { add { add_OnSiteBuilt(value); } remove { remove_OnSiteBuilt(value); } }
        event IBVe32XEvents_OnWizardRunEventHandler IBVe32XEvents_Event.OnWizardRun { add { add_OnWizardRun(value); } remove { remove_OnWizardRun(value); } }
        event IBVe32XEvents_OnIDUnknownEventHandler IBVe32XEvents_Event.OnIDUnknown { add { add_OnIDUnknown(value); } remove { remove_OnIDUnknown(value); } }
        event IBVe32XEvents_OnAccessDeniedEventHandler IBVe32XEvents_Event.OnAccessDenied { add { add_OnAccessDenied(value); } remove { remove_OnAccessDenied(value); } }
        event IBVe32XEvents_OnAuthorizedEventHandler IBVe32XEvents_Event.OnAuthorized { add { add_OnAuthorized(value); } remove { remove_OnAuthorized(value); } }
        event IBVe32XEvents_OnClickEventHandler IBVe32XEvents_Event.OnClick { add { add_OnClick(value); } remove { remove_OnClick(value); } }
        event IBVe32XEvents_OnKeyPressEventHandler IBVe32XEvents_Event.OnKeyPress { add { add_OnKeyPress(value); } remove { remove_OnKeyPress(value); } }

        /// <summary>
        /// Releases what the provider holds: each sink is unadvised and the connection point is
        /// let go.
        /// </summary>
        private void Finalize()
        {
            // lockTaken starts false, and Monitor.Enter sets it true only once the lock is held,
            // so the finally block releases the lock only when it was actually acquired.
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // When the connection point is already null there is nothing to unadvise, and the
                // method only takes and releases the lock.
                if (m_ConnectionPoint != null)
                {
                    // Each helper's m_dwCookie is the cookie that identifies its sink on the
                    // connection point. If Unadvise throws, the remaining helpers and the two
                    // assignments below are skipped, but the lock is still released.
                    foreach (IBVe32XEvents_SinkHelper helper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    // Clearing both fields makes a second call find null and skip the loop instead
                    // of unadvising the same cookies again.
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                if (lockTaken)
                    System.Threading.Monitor.Exit(this);
            }
        }
    }
}
