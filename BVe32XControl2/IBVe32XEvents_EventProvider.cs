/*
 * Bridges .NET event subscription to a COM connection point. Each add_ method subscribes one
 * handler: it creates a sink helper, registers it with the source through IConnectionPoint.Advise,
 * and keeps it in a shared list with the returned cookie. Each remove_ method finds the matching
 * helper, takes it out of the list and calls Unadvise with its cookie. The connection point is
 * looked up lazily from the container given to the constructor, on the first add after
 * construction or after the list has been emptied. The list and the connection point are shared by
 * every event, and all access to them runs under a lock on the provider object.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
using System.Threading;

namespace BVe32XControl2
{
    internal sealed partial class IBVe32XEvents_EventProvider : IBVe32XEvents_Event, IDisposable
    {
        // Methods
        private void Init()
        {
            // Placeholder for the out parameter of FindConnectionPoint; the null start value is
            // always overwritten by that call before it is read.
            IConnectionPoint result = null;
            // These 16 bytes form the interface ID the connection point is looked up by; the
            // Guid(byte[]) constructor requires exactly 16 bytes and throws otherwise.
            Guid riid = new Guid(new byte[]
            {
                    58,
                    130,
                    29,
                    133,
                    109,
                    157,
                    250,
                    79,
                    151,
                    78,
                    128,
                    255,
                    41,
                    202,
                    162,
                    174
            });
            // Asks the container for the connection point of that interface ID. Through the
            // ComTypes interop definition, a failing HRESULT surfaces as an exception. In that
            // case m_ConnectionPoint stays null, and the next add_ call runs Init again.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out result);
            // Once this shared field is non-null, later add_ calls skip Init and reuse the same
            // connection point for every event.
            m_ConnectionPoint = (IConnectionPoint)result;
            // The list is created together with the connection point, and the remove_ methods
            // clear both together. This ties the list's lifetime to one lookup of the connection
            // point.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes a handler by giving it its own sink helper and its own Advise connection.
        /// Three handlers therefore mean three separate Advise calls and three helpers in the
        /// shared list.
        /// </summary>
        public void add_OnHchanged(IBVe32XEvents_OnHchangedEventHandler value)
        {
            // This flag records whether Monitor.Enter actually acquired the lock, so the finally
            // block releases it only in that case.
            bool lockTaken = false;
            try
            {
                // Locks on the provider object itself. Every add_ and remove_ method uses this
                // same lock, so list and connection point changes from different events never
                // interleave.
                Monitor.Enter(this, ref lockTaken);
                // The connection point is null on the first subscription and again after the last
                // one was removed; only then is the lookup repeated.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                // A fresh helper per subscription. Its delegate fields for all other events stay
                // null, and that is how the remove_ methods tell which event a helper belongs to.
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Registers the helper as the sink the source calls back through. If Advise
                // throws, the helper is never added to the list, and the finally block still
                // releases the lock.
                m_ConnectionPoint.Advise(info, out cookie);
                // The cookie is the only token Unadvise accepts later, so it is stored on the
                // helper that owns this connection.
                info.m_dwCookie = cookie;
                // Only this one delegate field is set. remove_OnHchanged compares exactly this
                // field when it looks for the handler.
                info.m_OnHchangedDelegate = value;
                // Helpers are appended, so the list keeps subscription order. The remove_ scans
                // run from index 0, so the earliest matching subscription is the one removed.
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                // Runs even when Init, Advise or Add throws, so a failed subscription never leaves
                // the provider locked.
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Undoes one add_OnHchanged for a handler equal to value. It finds the helper, removes it
        /// from the list and ends its Advise connection. When that helper was the last subscription
        /// of any event, it also releases the connection point.
        /// </summary>
        public void remove_OnHchanged(IBVe32XEvents_OnHchangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // A null list means nothing is subscribed, either before the first add or after
                // the last remove. Removing then does nothing and throws nothing.
                if (m_aEventSinkHelpers != null)
                {
                    // The count is taken before any removal and is used afterwards to decide
                    // whether this removal empties the list.
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    // This guard is needed because the do-while body would otherwise run once and
                    // index into an empty list.
                    if (0 < count)
                    {
                        do
                        {
                            // Every entry is a sink helper, because the add_ methods are the only
                            // code shown adding to the list.
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // Helpers created by other add_ methods have null here and are
                            // skipped, so a handler registered for another event is never removed
                            // by this method.
                            if (helper.m_OnHchangedDelegate != null)
                            {
                                // Delegate equality compares target and method, and for multicast
                                // delegates the invocation list, rather than reference identity.
                                if (helper.m_OnHchangedDelegate.Equals(value))
                                {
                                    // The helper is taken out of the list first and then
                                    // unadvised. Its cookie is still readable through the local
                                    // helper variable.
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    // Ends the COM connection identified by the cookie that Advise
                                    // returned for this helper.
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // count is the size before RemoveAt. With count 1 the list is
                                    // now empty, so the connection point is released. With count
                                    // 3, two other subscriptions remain and it is kept.
                                    if (count <= 1)
                                    {
                                        // Drops the runtime callable wrapper's reference to the
                                        // connection point, because no sink is advised on it any
                                        // more.
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        // With both fields null, the next add_ method of any event
                                        // passes the null check and runs Init again for a new
                                        // lookup and a new list.
                                        m_aEventSinkHelpers = null;
                                    }
                                    // Stops after the first match, because RemoveAt shifted the
                                    // later entries. A handler added twice therefore needs two
                                    // remove calls, and each call removes one helper.
                                    break;
                                }
                            }
                            // When nothing matches, for example a handler never added or a null
                            // value (Delegate.Equals(null) is false), the loop ends without
                            // changing anything.
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnAchanged handler in the same way as add_OnHchanged. It shares the same
        /// list, lock and connection point, so adding here also keeps the connection point alive
        /// for every other event.
        /// </summary>
        public void add_OnAchanged(IBVe32XEvents_OnAchangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    // Lazy lookup. It runs only when no subscription of any event currently
                    // exists.
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Each subscription gets its own cookie from Advise, even when the same handler is
                // added more than once.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // The helper is marked as an OnAchanged subscription by filling only this field.
                info.m_OnAchangedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnAchanged subscription whose stored delegate equals value. If it was the
        /// only subscription of any event, it also releases the connection point and clears both
        /// fields.
        /// </summary>
        public void remove_OnAchanged(IBVe32XEvents_OnAchangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // The list is null before the first add and after the last remove, so this check
                // turns both cases into a no-op.
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // The null check keeps Equals from being called on a helper that
                            // belongs to another event.
                            if (helper.m_OnAchangedDelegate != null)
                            {
                                if (helper.m_OnAchangedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // For example: one OnAchanged and one OnClick subscription
                                    // give count 2. Removing the OnAchanged one leaves the
                                    // connection point in place for OnClick.
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    // Only one helper is removed per call, even when several
                                    // helpers hold equal delegates.
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnIDChanged handler. Init runs only when the connection point is null, so
        /// the first subscriber of any event pays for the lookup.
        /// </summary>
        public void add_OnIDChanged(IBVe32XEvents_OnIDChangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // The helper is passed to Advise before its delegate field is set. Both steps
                // happen under the lock, and the helper is only added to the list after both.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Fills only the OnIDChanged field, so remove_OnIDChanged can recognise this
                // helper.
                info.m_OnIDChangedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the earliest OnIDChanged subscription equal to value and unadvises it. If it was
        /// the last entry in the shared list, it releases the connection point.
        /// </summary>
        public void remove_OnIDChanged(IBVe32XEvents_OnIDChangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    // The loop bound is fixed here. That is safe because the loop breaks right
                    // after the one RemoveAt it performs.
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnIDChangedDelegate != null)
                            {
                                // Delegate equality rather than reference identity, so a new
                                // delegate built from the same target and method still matches.
                                if (helper.m_OnIDChangedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // A count of 0 cannot reach this point, because the loop body
                                    // only runs when count is above 0.
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnBrowsed handler through a new sink helper and its own Advise connection,
        /// stored in the shared list.
        /// </summary>
        public void add_OnBrowsed(IBVe32XEvents_OnBrowsedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // If Advise throws, nothing is recorded, and a later remove_OnBrowsed for this
                // handler finds no match.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnBrowsed slot of the helper is filled.
                info.m_OnBrowsedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Finds the first OnBrowsed helper equal to value, removes it, unadvises its cookie, and
        /// tears the connection point down when the list had only that entry.
        /// </summary>
        public void remove_OnBrowsed(IBVe32XEvents_OnBrowsedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // Skips helpers belonging to other events; their OnBrowsed field was
                            // never set.
                            if (helper.m_OnBrowsedDelegate != null)
                            {
                                if (helper.m_OnBrowsedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        // The list is dropped together with the connection point,
                                        // so no stale helpers survive into the next Init.
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnSelected handler. The lock makes Init, Advise and the list update one
        /// step relative to other add_ and remove_ calls.
        /// </summary>
        public void add_OnSelected(IBVe32XEvents_OnSelectedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Advise needs the connection point, which the check above guarantees is non-null
                // here.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Marks the helper as an OnSelected subscription.
                info.m_OnSelectedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnSelected subscription equal to value. Calls for an unknown or null handler
        /// change nothing.
        /// </summary>
        public void remove_OnSelected(IBVe32XEvents_OnSelectedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // Only helpers whose OnSelected field was set by add_OnSelected take
                            // part in the comparison.
                            if (helper.m_OnSelectedDelegate != null)
                            {
                                if (helper.m_OnSelectedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        // Reached only when this removal leaves the list empty
                                        // across all events.
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnSiteLoaded handler with its own helper and cookie in the shared list.
        /// </summary>
        public void add_OnSiteLoaded(IBVe32XEvents_OnSiteLoadedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // The cookie written here identifies exactly this subscription's connection.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnSiteLoaded slot is set; remove_OnSiteLoaded looks nowhere else.
                info.m_OnSiteLoadedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the earliest OnSiteLoaded helper matching value and ends its connection. If it
        /// was the last subscription, it releases the connection point.
        /// </summary>
        public void remove_OnSiteLoaded(IBVe32XEvents_OnSiteLoadedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnSiteLoadedDelegate != null)
                            {
                                // A match is removed at most once per call, because of the break
                                // below.
                                if (helper.m_OnSiteLoadedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        // Count before removal was 1, so no helper remains advised
                                        // on this connection point.
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnSiteSaved handler; the connection point is looked up first if no
        /// subscription currently exists.
        /// </summary>
        public void add_OnSiteSaved(IBVe32XEvents_OnSiteSavedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Each call to this method adds one connection, so adding the same handler twice
                // advises two helpers.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Fills the OnSiteSaved slot that remove_OnSiteSaved compares.
                info.m_OnSiteSavedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnSiteSaved subscription equal to value. When the list held only that
        /// helper, it also releases the connection point and resets both shared fields.
        /// </summary>
        public void remove_OnSiteSaved(IBVe32XEvents_OnSiteSavedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    // The size before removal decides later whether the connection point is
                    // released.
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnSiteSavedDelegate != null)
                            {
                                if (helper.m_OnSiteSavedDelegate.Equals(value))
                                {
                                    // RemoveAt shifts the following entries down one place; the
                                    // break right after keeps the index from skipping past them.
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnEdited handler under the shared lock, creating the connection point and
        /// list on demand.
        /// </summary>
        public void add_OnEdited(IBVe32XEvents_OnEditedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Registers the new helper with the connection point and receives its cookie.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnEdited field is set, which ties this helper to this event.
                info.m_OnEditedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first OnEdited subscription equal to value, unadvises it, and releases the
        /// connection point if that emptied the list.
        /// </summary>
        public void remove_OnEdited(IBVe32XEvents_OnEditedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // Null means the helper belongs to another event and is passed over.
                            if (helper.m_OnEditedDelegate != null)
                            {
                                if (helper.m_OnEditedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        // After this, m_aEventSinkHelpers is null, and the null
                                        // check at the start of every remove_ method makes further
                                        // removals no-ops.
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnCalculated handler via its own sink helper and Advise cookie.
        /// </summary>
        public void add_OnCalculated(IBVe32XEvents_OnCalculatedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // The out cookie is written to the helper right after Advise, before the helper
                // becomes visible in the list.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnCalculated slot is set on this helper.
                info.m_OnCalculatedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnCalculated subscription equal to value. The connection point is released
        /// only if no helper for any event remains.
        /// </summary>
        public void remove_OnCalculated(IBVe32XEvents_OnCalculatedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnCalculatedDelegate != null)
                            {
                                // Equality is checked only on the OnCalculated field of each
                                // helper.
                                if (helper.m_OnCalculatedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // With count 2 or more, the connection point stays, because
                                    // other helpers are still advised on it.
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnOptionsSet handler in the shared list, after a lazy lookup of the
        /// connection point if needed.
        /// </summary>
        public void add_OnOptionsSet(IBVe32XEvents_OnOptionsSetEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // One Advise per subscription; the source holds a separate sink for each.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnOptionsSet slot identifies this helper to remove_OnOptionsSet.
                info.m_OnOptionsSetDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first OnOptionsSet helper equal to value and unadvises it. If it was the
        /// last entry, it releases the connection point.
        /// </summary>
        public void remove_OnOptionsSet(IBVe32XEvents_OnOptionsSetEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // Helpers without an OnOptionsSet delegate are skipped without
                            // comparison.
                            if (helper.m_OnOptionsSetDelegate != null)
                            {
                                if (helper.m_OnOptionsSetDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    // Ends the search after one removal.
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnSiteBuilt handler through a fresh helper and cookie.
        /// </summary>
        public void add_OnSiteBuilt(IBVe32XEvents_OnSiteBuiltEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // A throwing Advise leaves both the list and the lock state unchanged, because the
                // finally block below releases the lock.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnSiteBuilt slot is filled.
                info.m_OnSiteBuiltDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnSiteBuilt subscription equal to value, unadvises it, and releases the
        /// connection point when it was the sole entry.
        /// </summary>
        public void remove_OnSiteBuilt(IBVe32XEvents_OnSiteBuiltEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnSiteBuiltDelegate != null)
                            {
                                // The earliest equal helper in subscription order is the one
                                // removed.
                                if (helper.m_OnSiteBuiltDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        // Runs only when the list held exactly this one helper
                                        // before RemoveAt.
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnWizardRun handler by advising a new helper on the shared connection
        /// point.
        /// </summary>
        public void add_OnWizardRun(IBVe32XEvents_OnWizardRunEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Each helper gets its own cookie; cookies are never shared between helpers.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnWizardRun slot is set on this helper.
                info.m_OnWizardRunDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the earliest OnWizardRun subscription equal to value and ends its connection. If
        /// none remain for any event, it releases the connection point.
        /// </summary>
        public void remove_OnWizardRun(IBVe32XEvents_OnWizardRunEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnWizardRunDelegate != null)
                            {
                                // Matches by delegate equality on the OnWizardRun field only.
                                if (helper.m_OnWizardRunDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        // Clearing the list here makes the next add_ call rebuild
                                        // it in Init.
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnIDUnknown handler, looking up the connection point first if no
        /// subscription exists.
        /// </summary>
        public void add_OnIDUnknown(IBVe32XEvents_OnIDUnknownEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Advise returns the cookie used later by remove_OnIDUnknown.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // The OnIDUnknown slot is the only one set on this helper.
                info.m_OnIDUnknownDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnIDUnknown subscription equal to value. When that empties the list, it
        /// releases the connection point.
        /// </summary>
        public void remove_OnIDUnknown(IBVe32XEvents_OnIDUnknownEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            // Skips helpers from other events, whose OnIDUnknown field is null.
                            if (helper.m_OnIDUnknownDelegate != null)
                            {
                                if (helper.m_OnIDUnknownDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // Compares against the size before removal, so a count of 1
                                    // means the list is now empty.
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnAccessDenied handler via a new helper and Advise cookie kept in the
        /// shared list.
        /// </summary>
        public void add_OnAccessDenied(IBVe32XEvents_OnAccessDeniedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Registers the helper with the source and receives its connection cookie.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnAccessDenied slot is filled.
                info.m_OnAccessDeniedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first OnAccessDenied helper equal to value and unadvises it, releasing the
        /// connection point if it was the last entry.
        /// </summary>
        public void remove_OnAccessDenied(IBVe32XEvents_OnAccessDeniedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnAccessDeniedDelegate != null)
                            {
                                // Equality is tested only when the helper's OnAccessDenied field
                                // is set.
                                if (helper.m_OnAccessDeniedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    // At most one subscription is removed per call.
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnAuthorized handler under the shared lock, with a lazy lookup of the
        /// connection point.
        /// </summary>
        public void add_OnAuthorized(IBVe32XEvents_OnAuthorizedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // A separate connection is made for this subscription.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnAuthorized slot is set on this helper.
                info.m_OnAuthorizedDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnAuthorized subscription equal to value. The connection point is released
        /// only when no other helper remains.
        /// </summary>
        public void remove_OnAuthorized(IBVe32XEvents_OnAuthorizedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnAuthorizedDelegate != null)
                            {
                                // Compares the OnAuthorized field with value using delegate
                                // equality.
                                if (helper.m_OnAuthorizedDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        // Reached only when this helper was the last one in the
                                        // shared list.
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnClick handler with its own helper and cookie.
        /// </summary>
        public void add_OnClick(IBVe32XEvents_OnClickEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Advise is called under the lock, so no concurrent remove_ call can release the
                // connection point during it.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnClick slot identifies this helper.
                info.m_OnClickDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the earliest OnClick subscription equal to value, unadvises it, and releases the
        /// connection point when it was the only entry.
        /// </summary>
        public void remove_OnClick(IBVe32XEvents_OnClickEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnClickDelegate != null)
                            {
                                // A null or unknown value never matches, so nothing is removed for
                                // it.
                                if (helper.m_OnClickDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        // Both fields are reset together, so the next add_ call
                                        // runs Init.
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes an OnKeyPress handler by advising a fresh helper and recording its cookie in
        /// the shared list.
        /// </summary>
        public void add_OnKeyPress(IBVe32XEvents_OnKeyPressEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IBVe32XEvents_SinkHelper info = new IBVe32XEvents_SinkHelper();
                int cookie;
                // Each call advises a new helper, even for a handler that is already subscribed.
                m_ConnectionPoint.Advise(info, out cookie);
                info.m_dwCookie = cookie;
                // Only the OnKeyPress slot is set on this helper.
                info.m_OnKeyPressDelegate = value;
                m_aEventSinkHelpers.Add(info);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnKeyPress subscription equal to value and ends its connection. When it was
        /// the last subscription of any event, it also releases the connection point.
        /// </summary>
        public void remove_OnKeyPress(IBVe32XEvents_OnKeyPressEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            IBVe32XEvents_SinkHelper helper = (IBVe32XEvents_SinkHelper)m_aEventSinkHelpers[index];
                            if (helper.m_OnKeyPressDelegate != null)
                            {
                                // Matches only helpers whose OnKeyPress field holds an equal
                                // delegate.
                                if (helper.m_OnKeyPressDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        // Runs when the list held just this helper before removal.
                                        Marshal.ReleaseComObject(m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                            }
                            index++;
                        } while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Stores the event source as a connection point container; no lookup or Advise happens
        /// until the first add_ call.
        /// </summary>
        public IBVe32XEvents_EventProvider(object container)
        {
            // An object that is not an IConnectionPointContainer fails this cast with
            // InvalidCastException at construction.
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        /// <summary>
        /// Runs the object's Finalize logic explicitly, then tells the runtime not to run the
        /// finalizer again later.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            // Removes this object from the finalization queue, so the runtime does not call the
            // finalizer again after the explicit call above.
            GC.SuppressFinalize(this);
        }

        // Fields
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per live subscription across all events. It is null before the
        /// first add and after the last remove, and is created and cleared together with
        /// m_ConnectionPoint.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point found lazily by Init. It is non-null exactly while the list exists, and
        /// released once the last helper is removed.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
    }
}
