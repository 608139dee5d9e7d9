/*
 * Connects managed event handlers to a COM object's connection point and exposes sixteen events as
 * add_/remove_ method pairs. The constructor only stores the object as an
 * IConnectionPointContainer. The first add_ call runs Init, which looks up the connection point
 * and creates the helper list that all events share. Each add_ call advises a new
 * _IAudioEditor2Events_SinkHelper holding one delegate and its cookie. Each remove_ call takes out
 * the first helper holding an equal delegate and unadvises its cookie; when the last helper of any
 * event goes, the connection point is released and both fields return to null, so a later add_
 * runs Init again. Every add_ and remove_ call locks on the instance.
 */
namespace LanviVia
{
    using System;
    using System.Runtime.InteropServices;
    using System.Collections;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// _IAudioEditor2Events_EventProvider.
    /// </summary>
    internal sealed partial class _IAudioEditor2Events_EventProvider : _IAudioEditor2Events_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and read only by Init. It stays set after the connection
        /// point is released, so a later Init can look the connection point up again from the same
        /// container.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Holds one helper for each add_ call whose Advise returned, with helpers for all sixteen
        /// events mixed in one list. It is null before the first add_ and again after the last
        /// helper is removed. Init creates it together with m_ConnectionPoint, and the final
        /// remove_ clears both, so the two are null or non-null together.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null until the first add_ and again after the final remove_. Every add_ tests it to
        /// decide whether Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Init.
        /// </summary>
        private void Init()
        {
            // Receives the out value from FindConnectionPoint; it stays null only if that call
            // fails.
            IConnectionPoint tmp = null;

            // The Guid(byte[]) constructor requires exactly 16 bytes and throws ArgumentException
            // for any other length; these bytes form the interface id passed to
            // FindConnectionPoint.
            Guid tmpEvent = new Guid(new Byte[]
            {
                80,
                174,
                92,
                244,
                140,
                143,
                95,
                64,
                147,
                16,
                99,
                23,
                229,
                239,
                114,
                164
            });

            // The ComTypes declaration returns void, so a failure HRESULT from the container is
            // raised as an exception. In that case neither field is assigned, and the add_ call
            // that ran Init throws before it creates or advises a helper.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpEvent, out tmp);
            m_ConnectionPoint = (IConnectionPoint)tmp;
            // Init runs only when m_ConnectionPoint is null, and the list is null at those times
            // too, so no live helpers are discarded here.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.DblClick"/>event.
        /// </summary>
        public void add_DblClick(_IAudioEditor2Events_DblClickEventHandler eventSink)
        {
            // The lock on the instance serializes every add_ and remove_ call, so the null test,
            // Init and the list update happen as one step and two threads subscribing at once
            // cannot both run Init.
            lock (this)
            {
                // Lazy setup: nothing touches COM until the first subscription, and the same test
                // restarts setup after the final remove_ has released the connection point.
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // A new helper is made for every subscription. Adding the same delegate twice
                // yields two helpers with two cookies, and each remove_ call then takes out only
                // one of them.
                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Advise registers the helper with the COM source and returns a cookie that
                // identifies this registration. If Advise throws, the helper is never added to the
                // list, so the list and the source stay consistent.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is kept on the helper because the matching remove_ call needs it for
                // Unadvise.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DblClickDelegate = eventSink;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.DblClick"/>event.
        /// </summary>
        public void remove_DblClick(_IAudioEditor2Events_DblClickEventHandler eventSink)
        {
            lock (this)
            {
                // A null list means nothing was added yet or the last helper was already removed;
                // the call then returns without any COM work.
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The count is read once before the loop. The loop ends right after its single
                // RemoveAt, so the shorter list is never indexed with the old count.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // This class fills only one delegate field on each helper, so helpers made for
                    // other events have no DblClick delegate and are skipped. Delegate.Equals
                    // compares target and method, so a new delegate built from the same method on
                    // the same object still matches.
                    if (tmpSinkHelper.m_DblClickDelegate != null && tmpSinkHelper.m_DblClickDelegate.Equals(eventSink))
                    {
                        // The helper leaves the list before Unadvise; if Unadvise throws, the
                        // helper is already gone from the list.
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // The count was taken before RemoveAt, so 1 means the list is now empty,
                        // counting handlers for every event and not just DblClick.
                        if (count == 1)
                        {
                            // Drops the runtime callable wrapper's reference to the connection
                            // point. Clearing both fields afterwards lets the next add_ find a
                            // null m_ConnectionPoint and run Init again.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        // Only the first matching helper is removed; a delegate added twice needs
                        // two remove_ calls.
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.MouseDown"/>event.
        /// </summary>
        public void add_MouseDown(_IAudioEditor2Events_MouseDownEventHandler eventSink)
        {
            // The same instance lock as every other add_ and remove_ call guards this method, so
            // subscribing to MouseDown cannot run in parallel with removing a handler of any other
            // event.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // This helper gets only its MouseDown field set below, so it matches nothing in
                // the remove_ methods of the other events.
                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                // The 0 is never read; Advise assigns the cookie through its out argument.
                Int32 cookie = 0;

                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseDownDelegate = eventSink;
                // The list entry is what remove_MouseDown searches; without it, the registration
                // could not be unadvised later.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.MouseDown"/>event.
        /// </summary>
        public void remove_MouseDown(_IAudioEditor2Events_MouseDownEventHandler eventSink)
        {
            lock (this)
            {
                // Returning here also covers removing a handler that was never added while no
                // subscriptions exist.
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Helpers whose MouseDown field is null belong to other events and are passed
                    // over. If no helper matches, the loop ends and nothing changes.
                    if (tmpSinkHelper.m_MouseDownDelegate != null && tmpSinkHelper.m_MouseDownDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Example: the list holds helpers A (MouseDown) and B (Meter).
                        // remove_MouseDown reads count 2, matches A at index 0, removes it and
                        // unadvises A's cookie. Since 2 is not 1, the connection point stays alive
                        // for B.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.MouseUp"/>event.
        /// </summary>
        public void add_MouseUp(_IAudioEditor2Events_MouseUpEventHandler eventSink)
        {
            // The whole subscription runs under the instance lock, so a remove_ call on another
            // thread cannot clear m_ConnectionPoint between the null test and Advise.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // The new helper holds no cookie or delegate until the lines after Advise fill
                // them in.
                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // The connection point keeps its own reference to the helper while it is advised;
                // the list keeps the managed reference used for removal.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseUpDelegate = eventSink;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.MouseUp"/>event.
        /// </summary>
        public void remove_MouseUp(_IAudioEditor2Events_MouseUpEventHandler eventSink)
        {
            lock (this)
            {
                // With no list there is no connection point either, so returning early also avoids
                // calling Unadvise on null.
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // The null test comes first so Equals is only called on a helper that really
                    // holds a MouseUp delegate.
                    if (tmpSinkHelper.m_MouseUpDelegate != null && tmpSinkHelper.m_MouseUpDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Example: with one MouseUp helper as the only entry, count is 1, so after
                        // Unadvise the connection point is released and both fields are cleared; a
                        // later add_ call of any event runs Init again.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.MouseMove"/>event.
        /// </summary>
        public void add_MouseMove(_IAudioEditor2Events_MouseMoveEventHandler eventSink)
        {
            // Locking the instance keeps the list and the connection point in step for MouseMove,
            // like every other event pair.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    // Init is needed here only if no subscription of any event is live, because
                    // the connection point is shared by all events.
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Every MouseMove subscription gets its own advise cookie, so registrations are
                // tracked per handler and not per event.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MouseMoveDelegate = eventSink;
                // Added only after Advise returned, so every listed helper holds a valid cookie.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.MouseMove"/>event.
        /// </summary>
        public void remove_MouseMove(_IAudioEditor2Events_MouseMoveEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // Helpers are matched in the order they were added, so the oldest equal MouseMove
                // handler is removed first.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    if (tmpSinkHelper.m_MouseMoveDelegate != null && tmpSinkHelper.m_MouseMoveDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        // Unadvise uses the cookie that Advise returned for this helper, ending
                        // that registration only.
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Handlers of other events still in the list keep the connection point
                        // alive: any count above 1 skips the release.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.Meter"/>event.
        /// </summary>
        public void add_Meter(_IAudioEditor2Events_MeterEventHandler eventSink)
        {
            // Meter subscriptions follow the same locked add sequence: lazy Init, a new helper,
            // Advise, then record cookie and delegate.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // If Init failed earlier with an exception, this line is never reached, because
                // Init throws before m_ConnectionPoint is set.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MeterDelegate = eventSink;
                // After this step the list length equals the number of live advise registrations
                // made by this instance.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.Meter"/>event.
        /// </summary>
        public void remove_Meter(_IAudioEditor2Events_MeterEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // Example: after Meter handler M was added twice, the list holds two Meter
                // helpers. remove_Meter(M) reads count 2, removes index 0 only and breaks, so one
                // registration of M stays.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Only the Meter field is compared; the same delegate instance stored under
                    // another event's helper would not match here.
                    if (tmpSinkHelper.m_MeterDelegate != null && tmpSinkHelper.m_MeterDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Release happens only when this removal empties the shared list.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.BlockOperation"/>event.
        /// </summary>
        public void add_BlockOperation(_IAudioEditor2Events_BlockOperationEventHandler eventSink)
        {
            // The lock makes BlockOperation subscription atomic with respect to all other
            // subscribe and unsubscribe calls on this instance.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Advise is called before the cookie and delegate are stored on the helper,
                // because the cookie only exists once Advise has returned.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_BlockOperationDelegate = eventSink;
                // The helper joins the shared list, and its presence keeps the connection point
                // alive for every event until it is removed.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.BlockOperation"/>event.
        /// </summary>
        public void remove_BlockOperation(_IAudioEditor2Events_BlockOperationEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // Searching a list that mixes all events is linear in the total number of
                // subscriptions.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Matches a BlockOperation helper whose stored delegate equals the argument; a
                    // null argument never matches because Equals with null returns false.
                    if (tmpSinkHelper.m_BlockOperationDelegate != null && tmpSinkHelper.m_BlockOperationDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Example: the list holds one BlockOperation helper and one EndPlay
                        // helper. Removing the BlockOperation handler sees count 2, so the
                        // connection point stays for EndPlay.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.ChangePosition"/>event.
        /// </summary>
        public void add_ChangePosition(_IAudioEditor2Events_ChangePositionEventHandler eventSink)
        {
            // ChangePosition uses the same guarded sequence; the lock covers Init, Advise and the
            // list insertion together.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // The helper is passed to Advise as the callback object; the returned cookie ties
                // this one registration to it.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ChangePositionDelegate = eventSink;
                // The delegate is stored before the helper is listed, so remove_ChangePosition can
                // find it by delegate as soon as it is in the list.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.ChangePosition"/>event.
        /// </summary>
        public void remove_ChangePosition(_IAudioEditor2Events_ChangePositionEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The count before removal decides, after the match, whether the shared connection
                // point must be torn down.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Helpers whose ChangePosition field is empty are skipped, which also skips
                    // helpers for other events.
                    if (tmpSinkHelper.m_ChangePositionDelegate != null && tmpSinkHelper.m_ChangePositionDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // If the only remaining helper was this one, the connection point
                        // reference is released and the provider returns to its state right after
                        // construction.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.EndPlay"/>event.
        /// </summary>
        public void add_EndPlay(_IAudioEditor2Events_EndPlayEventHandler eventSink)
        {
            // EndPlay subscription: same lock, lazy Init and per-handler Advise as every add_
            // method here.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // The same connection point serves all events, so EndPlay handlers share it with
                // every other subscription.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_EndPlayDelegate = eventSink;
                // Recording the helper lets remove_EndPlay find it by delegate and reuse its
                // cookie.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.EndPlay"/>event.
        /// </summary>
        public void remove_EndPlay(_IAudioEditor2Events_EndPlayEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // Iteration starts at the oldest helper, so the earliest equal EndPlay handler is
                // the one removed.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Equality, not reference identity, decides the match, so a delegate recreated
                    // from the same method and object removes an earlier subscription.
                    if (tmpSinkHelper.m_EndPlayDelegate != null && tmpSinkHelper.m_EndPlayDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Release only after this EndPlay helper was the last subscription of any
                        // event.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.ChangePlayPosition"/>event.
        /// </summary>
        public void add_ChangePlayPosition(_IAudioEditor2Events_ChangePlayPositionEventHandler eventSink)
        {
            // ChangePlayPosition subscription is serialized with all others by the instance lock.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Each ChangePlayPosition handler is advised separately; two handlers mean two
                // cookies at the connection point.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ChangePlayPositionDelegate = eventSink;
                // The helper is listed only when Advise succeeded, so a failed Advise leaves no
                // stale entry.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.ChangePlayPosition"/>event.
        /// </summary>
        public void remove_ChangePlayPosition(_IAudioEditor2Events_ChangePlayPositionEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // Example: list holds one ChangePlayPosition helper; count is 1, the match is at
                // index 0, and after Unadvise the provider releases the connection point.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Only ChangePlayPosition helpers can match here, because this class sets just
                    // one delegate field per helper.
                    if (tmpSinkHelper.m_ChangePlayPositionDelegate != null && tmpSinkHelper.m_ChangePlayPositionDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // With count above 1 the connection point stays, because other helpers are
                        // still advised on it.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.EndOperation"/>event.
        /// </summary>
        public void add_EndOperation(_IAudioEditor2Events_EndOperationEventHandler eventSink)
        {
            // EndOperation subscriptions follow the same locked add sequence as the other events.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Advise hands the helper to the COM source; its cookie is kept for the matching
                // remove_ call.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_EndOperationDelegate = eventSink;
                // After this step the helper counts toward keeping the shared connection point
                // alive.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.EndOperation"/>event.
        /// </summary>
        public void remove_EndOperation(_IAudioEditor2Events_EndOperationEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The list can hold helpers for all sixteen events, so this loop may pass many
                // before reaching an EndOperation helper.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // A handler that was never added finds no match, and the method ends without
                    // changes.
                    if (tmpSinkHelper.m_EndOperationDelegate != null && tmpSinkHelper.m_EndOperationDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Tear-down runs only when this removal empties the list, so handlers of
                        // other events keep receiving registrations.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.MarkerClick"/>event.
        /// </summary>
        public void add_MarkerClick(_IAudioEditor2Events_MarkerClickEventHandler eventSink)
        {
            // MarkerClick subscription under the shared instance lock.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // A separate advise registration is created for each MarkerClick handler.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MarkerClickDelegate = eventSink;
                // Listed after Advise, so remove_MarkerClick can later find this helper and its
                // cookie.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.MarkerClick"/>event.
        /// </summary>
        public void remove_MarkerClick(_IAudioEditor2Events_MarkerClickEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The count taken here is the list size before any removal in this call.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Match on the MarkerClick field only; the first equal delegate wins.
                    if (tmpSinkHelper.m_MarkerClickDelegate != null && tmpSinkHelper.m_MarkerClickDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // The last subscription of any event triggers the release of the
                        // connection point.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.NewMarker"/>event.
        /// </summary>
        public void add_NewMarker(_IAudioEditor2Events_NewMarkerEventHandler eventSink)
        {
            // NewMarker subscription uses the same guarded, lazily initialized sequence.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Advise returns a fresh cookie for this handler's registration.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_NewMarkerDelegate = eventSink;
                // The helper stays listed until remove_NewMarker takes it out with an equal
                // delegate.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.NewMarker"/>event.
        /// </summary>
        public void remove_NewMarker(_IAudioEditor2Events_NewMarkerEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The loop visits helpers in insertion order and stops at the first match.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Helpers without a NewMarker delegate, including those for other events, are
                    // skipped.
                    if (tmpSinkHelper.m_NewMarkerDelegate != null && tmpSinkHelper.m_NewMarkerDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Example: only this NewMarker helper is listed, so count is 1; after
                        // Unadvise the connection point is released and both fields become null.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.GainChange"/>event.
        /// </summary>
        public void add_GainChange(_IAudioEditor2Events_GainChangeEventHandler eventSink)
        {
            // GainChange subscription under the instance lock, with Init when no connection point
            // exists yet.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Each GainChange handler gets its own registration at the shared connection
                // point.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_GainChangeDelegate = eventSink;
                // The listed helper is what remove_GainChange searches to unadvise this
                // registration.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.GainChange"/>event.
        /// </summary>
        public void remove_GainChange(_IAudioEditor2Events_GainChangeEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // A list holding only helpers for other events yields no match here, leaving
                // everything unchanged.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Equal delegates match, so removing a handler that was added twice needs two
                    // calls.
                    if (tmpSinkHelper.m_GainChangeDelegate != null && tmpSinkHelper.m_GainChangeDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Release only when this removal leaves the shared list empty.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.ScaleXClick"/>event.
        /// </summary>
        public void add_ScaleXClick(_IAudioEditor2Events_ScaleXClickEventHandler eventSink)
        {
            // ScaleXClick subscription with the same lock and lazy Init as the others.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // A new registration and cookie are made for this ScaleXClick handler.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ScaleXClickDelegate = eventSink;
                // Adding the helper keeps the connection point in use until it is removed.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.ScaleXClick"/>event.
        /// </summary>
        public void remove_ScaleXClick(_IAudioEditor2Events_ScaleXClickEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // Count before removal, used after the match to decide on tear-down.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Only helpers holding a ScaleXClick delegate take part in the comparison.
                    if (tmpSinkHelper.m_ScaleXClickDelegate != null && tmpSinkHelper.m_ScaleXClickDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // If this was the last helper of any event, the connection point is
                        // released and both fields are reset.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.ScaleYClick"/>event.
        /// </summary>
        public void add_ScaleYClick(_IAudioEditor2Events_ScaleYClickEventHandler eventSink)
        {
            // ScaleYClick subscription guarded by the same lock as every add_ and remove_ call.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // A separate advise registration is made for this ScaleYClick handler.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ScaleYClickDelegate = eventSink;
                // The helper is listed so remove_ScaleYClick can find its cookie later.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.ScaleYClick"/>event.
        /// </summary>
        public void remove_ScaleYClick(_IAudioEditor2Events_ScaleYClickEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The linear search stops at the first ScaleYClick helper with an equal delegate.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // A helper whose ScaleYClick field is null belongs to another event.
                    if (tmpSinkHelper.m_ScaleYClickDelegate != null && tmpSinkHelper.m_ScaleYClickDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Count 1 here means no subscription of any event remains after this
                        // removal.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Adds a handler for the<see cref="_IAudioEditor2Events_Event.ChangeMarker"/>event.
        /// </summary>
        public void add_ChangeMarker(_IAudioEditor2Events_ChangeMarkerEventHandler eventSink)
        {
            // ChangeMarker subscription under the instance lock, starting Init if needed.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    this.Init();
                }

                _IAudioEditor2Events_SinkHelper sinkHelper = new _IAudioEditor2Events_SinkHelper();
                Int32 cookie = 0;

                // Advise makes a new registration; its cookie is stored on the helper next.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ChangeMarkerDelegate = eventSink;
                // After this step the helper is live and counted in the shared list.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes a handler for the<see cref="_IAudioEditor2Events_Event.ChangeMarker"/>event.
        /// </summary>
        public void remove_ChangeMarker(_IAudioEditor2Events_ChangeMarkerEventHandler eventSink)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                {
                    return;
                }

                // The count is taken before the search; the loop exits after at most one removal.
                int count = m_aEventSinkHelpers.Count;
                for (int index = 0; index < count; ++index)
                {
                    _IAudioEditor2Events_SinkHelper tmpSinkHelper = (_IAudioEditor2Events_SinkHelper)m_aEventSinkHelpers[index];
                    // Only a ChangeMarker helper holding an equal delegate is removed.
                    if (tmpSinkHelper.m_ChangeMarkerDelegate != null && tmpSinkHelper.m_ChangeMarkerDelegate.Equals(eventSink))
                    {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                        // Example: helpers for ChangeMarker and GainChange are listed; removing
                        // the ChangeMarker handler sees count 2, so the connection point stays for
                        // GainChange.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// _IAudioEditor2Events_EventProvider.
        /// </summary>
        public _IAudioEditor2Events_EventProvider(object pContainer)
        {
            // The cast fails with InvalidCastException if the object does not support
            // IConnectionPointContainer. No connection point is looked up here; that waits for the
            // first add_ call.
            m_ConnectionPointContainer = (IConnectionPointContainer)pContainer;
        }

        /// <summary>
        /// Dispose.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
