/*
 * Connects a COM event source to .NET delegates for 20 event kinds, each with an add_ and a
 * remove_ method. The constructor keeps the source as an IConnectionPointContainer. The first add_
 * call runs Init, which finds the connection point for _DKViewEvents and starts an empty helper
 * list. Each add_ call creates a new _DKViewEvents_SinkHelper, advises it on that point, and
 * stores the handler and the returned cookie on it. Each remove_ call unadvises the first helper
 * that holds an equal handler; when that helper was the last one, it releases the point and clears
 * both fields so a later add_ starts over.
 */
namespace KViewLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class _DKViewEvents_EventProvider : _DKViewEvents_Event, IDisposable
        {
            /// <summary>
            /// The source object seen through its IConnectionPointContainer interface. The
            /// constructor sets it once, and Init reads it each time the connection point has to be
            /// found again.
            /// </summary>
            private IConnectionPointContainer m_ConnectionPointContainer;
            /// <summary>
            /// Holds one _DKViewEvents_SinkHelper for each successful add_ call of any event kind,
            /// in the order they were added. It is null before the first add_ and again after the
            /// last helper is removed, which is why every remove_ method tests it before looping.
            /// </summary>
            private ArrayList m_aEventSinkHelpers;
            /// <summary>
            /// The connection point for _DKViewEvents. It is null before the first add_ and after
            /// the last helper is removed, and every add_ method calls Init whenever it finds it
            /// null.
            /// </summary>
            private IConnectionPoint m_ConnectionPoint;
            /// <summary>
            /// Runs only under the provider lock, from an add_ method that found m_ConnectionPoint
            /// null. It sets the connection point and replaces the helper list, so both fields
            /// become usable together.
            /// </summary>
            private void Init()
            {
                IConnectionPoint connectionPoint = null;
                // The interface ID of _DKViewEvents is requested from the container. Under COM
                // rules, a sink passed to Advise on the returned point must implement the
                // interface with this ID.
                Guid eventsGuid = typeof(_DKViewEvents).GUID;
                // A failed lookup comes back from this ComTypes call as an exception, so the
                // assignments below are skipped and both fields keep their old values.
                m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
                // The field is written only after the lookup returns, so after a failure
                // m_ConnectionPoint is still null and the next add_ call tries Init again.
                m_ConnectionPoint = connectionPoint;
                // Every Init makes a new list. The only code that sets m_ConnectionPoint to null
                // also sets this list to null, so no registered helper is dropped here.
                m_aEventSinkHelpers = new ArrayList();
            }
            /// <summary>
            /// Each call creates its own helper and its own Advise connection, even for a handler
            /// that is already registered. A handler added twice therefore takes two remove_Paint
            /// calls to undo.
            /// </summary>
            public void add_Paint(_DKViewEvents_PaintEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                // The lock makes the null test, Init, Advise and the list insert one step. Without
                // it, two threads adding the first handlers at the same time could both run Init,
                // and one would replace the list the other had just filled.
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        // The connection point is looked up lazily: only when the first handler of
                        // any kind arrives, or the first one after all handlers were removed.
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    // Advise hands the helper to the COM source, which can then call it for
                    // _DKViewEvents events. The returned cookie is the key that Unadvise needs to
                    // end this particular connection.
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    // The cookie is kept on the helper itself so that remove_Paint can unadvise
                    // exactly the connection this handler owns.
                    helper.m_dwCookie = dwCookie;
                    // Only the Paint field is set on this helper, and its other delegate fields
                    // stay null. Those null fields are what let every other remove_ method pass
                    // this helper by.
                    helper.m_PaintDelegate =
                        handler;
                    // The helper is listed only after Advise has succeeded. If Advise throws,
                    // nothing is added, and a connection point found by Init stays in place for
                    // later calls.
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Scans the shared helper list in order, acts on the first helper whose Paint delegate
            /// equals the handler, and stops. A handler that was never added, or was already
            /// removed, matches nothing, and the call returns with no change.
            /// </summary>
            public void remove_Paint(_DKViewEvents_PaintEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    // Null means no handler of any kind is registered, either before the first
                    // add_ or after the last removal, so there is nothing to unadvise.
                    if (m_aEventSinkHelpers != null)
                    {
                        // Size is the count before removal and includes helpers of every event
                        // kind, not only Paint ones. It decides below whether this helper was the
                        // last connection.
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            // The null test passes over helpers made for other events, whose Paint
                            // field is null. Delegate Equals compares target and method, so a
                            // separately created delegate for the same method on the same object
                            // still matches.
                            if (((helper.m_PaintDelegate !=
                                        null)
                                        && helper.m_PaintDelegate.Equals(handler)))
                            {
                                // Removing from the list while indexing it works here because
                                // every path after RemoveAt leaves the loop with break, so the
                                // shifted indices are never read.
                                m_aEventSinkHelpers.RemoveAt(Index);
                                // Ends this helper's COM connection with the cookie saved by
                                // add_Paint. RemoveAt has already run, so if Unadvise throws, the
                                // helper is gone from the list while the source may still hold its
                                // connection.
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Size > 1 means other helpers remain after this removal. For
                                // example, with 3 helpers Size is 3; one is removed, 2 remain, and
                                // the shared connection point must stay.
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // Reached only when Size was 1, so the list is now empty.
                                // ReleaseComObject decrements the runtime callable wrapper's
                                // reference count on the connection point.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                // Both fields go back to null, so the next add_ of any kind runs
                                // Init again and fetches a new connection point from the
                                // container.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Follows the same sequence as add_Paint but fills the Resize delegate field, so only
            /// remove_Resize can later match this helper.
            /// </summary>
            public void add_Resize(_DKViewEvents_ResizeEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ResizeDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Removes at most one helper per call. If a handler was added twice, the first call
            /// unadvises the earlier helper and a second call is needed for the later one.
            /// </summary>
            public void remove_Resize(_DKViewEvents_ResizeEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ResizeDelegate !=
                                        null)
                                        && helper.m_ResizeDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Trace for a handler added twice with nothing else registered:
                                // the first call sees Size 2 and keeps the point, and the second
                                // call sees Size 1 and releases it.
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// With 3 handlers registered on any events, the source holds 3 separate sinks from
            /// this provider, each with its own cookie.
            /// </summary>
            public void add_DisplayChange(_DKViewEvents_DisplayChangeEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_DisplayChangeDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Trace with the list [Paint A, DisplayChange B, Click C]: removing B finds it at
            /// Index 1 with Size 3. B is removed and unadvised, the loop breaks, and [Paint A,
            /// Click C] stays advised.
            /// </summary>
            public void remove_DisplayChange(_DKViewEvents_DisplayChangeEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_DisplayChangeDelegate !=
                                        null)
                                        && helper.m_DisplayChangeDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // The release depends only on this removal emptying the list,
                                // whatever mix of events was registered earlier.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Uses the same helper list as every other event kind, so Prepaint helpers sit among
            /// the others in the order they were added.
            /// </summary>
            public void add_Prepaint(_DKViewEvents_PrepaintEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    // A null handler is still advised and listed, but no remove_ call can match
                    // its helper later, because every delegate field on that helper is null.
                    helper.m_PrepaintDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Passing null as the handler matches nothing here, since a non-null delegate never
            /// equals null.
            /// </summary>
            public void remove_Prepaint(_DKViewEvents_PrepaintEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            // On a helper added for Paint, the Prepaint field is null, so && stops
                            // before Equals and the call cannot raise a NullReferenceException on
                            // a mixed list.
                            if (((helper.m_PrepaintDelegate !=
                                        null)
                                        && helper.m_PrepaintDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// The helper is a new local object that is placed in the list once, so its cookie
            /// field refers to exactly one connection.
            /// </summary>
            public void add_ZoneMove(_DKViewEvents_ZoneMoveEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZoneMoveDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Only helpers with a ZoneMove delegate are candidates. The loop can run through the
            /// whole list without a match, and then neither Unadvise nor the release happens.
            /// </summary>
            public void remove_ZoneMove(_DKViewEvents_ZoneMoveEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZoneMoveDelegate !=
                                        null)
                                        && helper.m_ZoneMoveDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // The release and the nulling of both fields happen under the
                                // lock, so no concurrent add_ or remove_ can find the released
                                // point still stored in the field.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// The ZoneResize field receives the handler. Like all add_ methods, this one is safe
            /// to call before any other add_, because Init runs on demand.
            /// </summary>
            public void add_ZoneResize(_DKViewEvents_ZoneResizeEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    // After a full teardown this calls Init again, which runs FindConnectionPoint
                    // on the container kept since construction.
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZoneResizeDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Size is read once before the loop. The loop exits on the first match, so the index
            /// never moves past a shortened list.
            /// </summary>
            public void remove_ZoneResize(_DKViewEvents_ZoneResizeEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZoneResizeDelegate !=
                                        null)
                                        && helper.m_ZoneResizeDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // Reached when the ZoneResize helper was the only entry: Size was
                                // 1, and after RemoveAt the count is 0.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// dwCookie starts at 0 and is overwritten by Advise through the out parameter. The
            /// helper receives the value only after Advise returns.
            /// </summary>
            public void add_ZoneCreate(_DKViewEvents_ZoneCreateEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZoneCreateDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// After the last removal sets the list to null, later remove_ calls of any kind stop
            /// at the null test without touching COM.
            /// </summary>
            public void remove_ZoneCreate(_DKViewEvents_ZoneCreateEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZoneCreateDelegate !=
                                        null)
                                        && helper.m_ZoneCreateDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Each ZoneDelete handler gets its own helper and cookie, independent of any
            /// ZonePreDelete handler registered alongside it.
            /// </summary>
            public void add_ZoneDelete(_DKViewEvents_ZoneDeleteEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZoneDeleteDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// For multicast delegates, Equals compares the whole invocation list, so a combined
            /// handler matches only the same combination it was added with.
            /// </summary>
            public void remove_ZoneDelete(_DKViewEvents_ZoneDeleteEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZoneDeleteDelegate !=
                                        null)
                                        && helper.m_ZoneDeleteDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// lock(this) uses the provider instance as the monitor. Any other code that locks this
            /// same object waits for these add_ and remove_ calls, and they wait for it.
            /// </summary>
            public void add_ZoneClick(_DKViewEvents_ZoneClickEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZoneClickDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Same search as remove_Paint, keyed on the ZoneClick field. Helpers for other events
            /// stay in place and keep their connections.
            /// </summary>
            public void remove_ZoneClick(_DKViewEvents_ZoneClickEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZoneClickDelegate !=
                                        null)
                                        && helper.m_ZoneClickDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// The handler is stored after Advise has returned, inside the same locked section that
            /// adds the helper to the list.
            /// </summary>
            public void add_ZonePreDelete(_DKViewEvents_ZonePreDeleteEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZonePreDeleteDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// With Paint, ZonePreDelete and ZoneDelete handlers registered, removing the
            /// ZonePreDelete one leaves the other two advised on the same point.
            /// </summary>
            public void remove_ZonePreDelete(_DKViewEvents_ZonePreDeleteEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZonePreDeleteDelegate !=
                                        null)
                                        && helper.m_ZonePreDeleteDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// A new helper is advised for each call, so the source's sink count grows by one for
            /// every ZoneDblClick registration.
            /// </summary>
            public void add_ZoneDblClick(_DKViewEvents_ZoneDblClickEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ZoneDblClickDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Only the first helper whose ZoneDblClick delegate equals the handler is removed.
            /// Later equal entries stay until further calls remove them.
            /// </summary>
            public void remove_ZoneDblClick(_DKViewEvents_ZoneDblClickEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ZoneDblClickDelegate !=
                                        null)
                                        && helper.m_ZoneDblClickDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// MouseMoveActual handlers use their own delegate field, separate from the MouseMove
            /// field, so the two events are added and removed independently.
            /// </summary>
            public void add_MouseMoveActual(_DKViewEvents_MouseMoveActualEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_MouseMoveActualDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// A helper registered for MouseMove has a null MouseMoveActual field, so it is passed
            /// over here even when the same delegate instance was used.
            /// </summary>
            public void remove_MouseMoveActual(_DKViewEvents_MouseMoveActualEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_MouseMoveActualDelegate !=
                                        null)
                                        && helper.m_MouseMoveActualDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// The Click field receives the handler. The connection point used is the single one
            /// shared by all event kinds.
            /// </summary>
            public void add_Click(_DKViewEvents_ClickEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_ClickDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// The lookup uses the Click field only. Removing a Click handler does not affect a
            /// DblClick helper that holds the same delegate.
            /// </summary>
            public void remove_Click(_DKViewEvents_ClickEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_ClickDelegate !=
                                        null)
                                        && helper.m_ClickDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // Once ReleaseComObject has run, the field is cleared right away,
                                // so this provider no longer uses the released wrapper.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Adds to the same helper count that every remove_ method reads as Size.
            /// </summary>
            public void add_DblClick(_DKViewEvents_DblClickEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_DblClickDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Size counts every event's helpers. With one DblClick helper and one Click helper,
            /// Size is 2, so removing the DblClick one keeps the point for Click.
            /// </summary>
            public void remove_DblClick(_DKViewEvents_DblClickEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_DblClickDelegate !=
                                        null)
                                        && helper.m_DblClickDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Runs the same locked sequence as the other add_ methods: lazy Init, Advise, then
            /// store the cookie and the KeyDown handler and list the helper.
            /// </summary>
            public void add_KeyDown(_DKViewEvents_KeyDownEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_KeyDownDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// If the list is null because nothing is registered, this returns at once, even for a
            /// handler that was once added and then removed.
            /// </summary>
            public void remove_KeyDown(_DKViewEvents_KeyDownEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_KeyDownDelegate !=
                                        null)
                                        && helper.m_KeyDownDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// The KeyPress field is the only delegate set on this helper, which keeps it invisible
            /// to every remove_ method except remove_KeyPress.
            /// </summary>
            public void add_KeyPress(_DKViewEvents_KeyPressEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_KeyPressDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Each matching call removes one KeyPress helper and one COM connection. Counts are
            /// not shared between equal delegates.
            /// </summary>
            public void remove_KeyPress(_DKViewEvents_KeyPressEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_KeyPressDelegate !=
                                        null)
                                        && helper.m_KeyPressDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// If Init or Advise throws, the lock is released as the exception leaves the block,
            /// and the list is unchanged.
            /// </summary>
            public void add_KeyUp(_DKViewEvents_KeyUpEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_KeyUpDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Unadvise runs only for the matched helper. The cookies of every other listed helper
            /// remain valid on the same connection point.
            /// </summary>
            public void remove_KeyUp(_DKViewEvents_KeyUpEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_KeyUpDelegate !=
                                        null)
                                        && helper.m_KeyUpDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Registers a MouseDown sink. Until a matching remove_MouseDown call, the helper stays
            /// both in the list and on the source.
            /// </summary>
            public void add_MouseDown(_DKViewEvents_MouseDownEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_MouseDownDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// If the list holds only this MouseDown helper, the removal below empties it and leads
            /// to the release path.
            /// </summary>
            public void remove_MouseDown(_DKViewEvents_MouseDownEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_MouseDownDelegate !=
                                        null)
                                        && helper.m_MouseDownDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// MouseMove handlers are kept apart from MouseMoveActual ones, because each add_
            /// method fills only its own delegate field.
            /// </summary>
            public void add_MouseMove(_DKViewEvents_MouseMoveEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_MouseMoveDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// The match uses delegate Equals, not reference identity, so a new delegate built from
            /// the same method and target unsubscribes the earlier one.
            /// </summary>
            public void remove_MouseMove(_DKViewEvents_MouseMoveEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_MouseMoveDelegate !=
                                        null)
                                        && helper.m_MouseMoveDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// MouseUp subscription follows the same steps. The list order is the order of add_
            /// calls across all events.
            /// </summary>
            public void add_MouseUp(_DKViewEvents_MouseUpEventHandler
                handler)
            {
                _DKViewEvents_SinkHelper helper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    helper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(helper, out
                        dwCookie);
                    helper.m_dwCookie = dwCookie;
                    helper.m_MouseUpDelegate =
                        handler;
                    m_aEventSinkHelpers.Add(helper);
                }
            }
            /// <summary>
            /// Only a helper whose MouseUp delegate equals the handler is touched. The others keep
            /// their place and their connections.
            /// </summary>
            public void remove_MouseUp(_DKViewEvents_MouseUpEventHandler
                handler)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper helper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            helper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((helper.m_MouseUpDelegate !=
                                        null)
                                        && helper.m_MouseUpDelegate.Equals(handler)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // Runs only when this MouseUp helper was the last entry of any
                                // kind, leaving the provider back in its state right after
                                // construction.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            ///Constructor
            ///</summary>
            ///<param name="RCW">
            ///The associated RCW object for the connectionpoint.
            ///</param>
            public _DKViewEvents_EventProvider(System.Object RCW)
            {
                // The cast queries the COM object for IConnectionPointContainer and throws
                // InvalidCastException if it is not supported. No connection point is looked up
                // here; that waits for the first add_ call.
                m_ConnectionPointContainer =
                    ((IConnectionPointContainer)(RCW));
            }
            /// <summary>
            /// Runs Cleanup and then GC.SuppressFinalize, which tells the runtime not to call a
            /// finalizer for this instance.
            /// </summary>
            public void Dispose()
            {
                // Cleanup runs before the finalizer is suppressed, so if Cleanup throws, the
                // suppression call is skipped.
                Cleanup();
                System.GC.SuppressFinalize(this);
            }
        }
}
