namespace KViewLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class _DKViewEvents_EventProvider : _DKViewEvents_Event, IDisposable
        {
            /// <summary>
            /// One connection point and one list of sink helpers serve every event kind here, so
            /// adding or removing any handler changes state that all the others share. Init creates
            /// both on the first add, and both are dropped together when the last helper of any
            /// kind is removed.
            /// </summary>
            private IConnectionPointContainer m_ConnectionPointContainer;
            /// <summary>
            /// Holds one sink helper per added handler, whatever its event kind. It is null before
            /// the first add and again after the last remove.
            /// </summary>
            private ArrayList m_aEventSinkHelpers;
            /// <summary>
            /// Null means no subscription exists. Every add method tests this field, not the list,
            /// to decide whether Init must run.
            /// </summary>
            private IConnectionPoint m_ConnectionPoint;
            /// <summary>
            /// Looks up the connection point for the event interface and starts an empty helper
            /// list. Callers hold the lock and call it only while m_ConnectionPoint is null, so any
            /// earlier list has already been discarded.
            /// </summary>
            private void Init()
            {
                IConnectionPoint tmp = null;
                // These 16 bytes are the interface ID requested from the container. Under COM
                // rules, a sink passed to Advise on the returned point must implement the
                // interface with this ID.
                Guid eventsGuid = new Guid(new byte[] {
                    162, 197, 14, 158, 253, 35, 207, 17,
                    175, 190, 0, 170, 0, 107, 119, 203 });
                // A failing HRESULT from this call surfaces as an exception before either field is
                // set. The lock is then released, and the next add tries Init again.
                m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out tmp);
                m_ConnectionPoint = (IConnectionPoint)tmp;
                // A fresh list means helpers from an earlier subscription can never be unadvised
                // against this new connection point.
                m_aEventSinkHelpers = new ArrayList();
            }
            /// <summary>
            /// Subscribes one Paint handler. Every add, for any event kind, makes its own sink
            /// helper and its own Advise call, so three handlers mean three cookies on the same
            /// connection point. Adding the same delegate twice gives two independent
            /// subscriptions.
            /// </summary>
            public void add_Paint(_DKViewEvents_PaintEventHandler
                _DKViewEvents_PaintEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                // Locks on the provider itself, so adds and removes of every event kind are
                // serialized over the shared list and connection point.
                lock (this)
                {
                    // This is the first handler overall, or the first since the last one was
                    // removed, so the connection point is fetched again.
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    // Advise runs before the helper is recorded. If it throws, the list is
                    // unchanged and no cookie is kept, but a connection point that Init just
                    // fetched stays held.
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    // The cookie is the only handle Unadvise accepts, so it is kept on the helper
                    // for the matching remove.
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    // Only the Paint field is set on this helper. Remove methods find helpers by
                    // testing their own field for non-null, so each helper belongs to exactly one
                    // event kind.
                    _DKViewEvents_SinkHelper.m_PaintDelegate =
                        _DKViewEvents_PaintEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Removes one subscription of the given Paint handler: the first helper, in add order,
            /// whose Paint delegate equals it. A delegate added twice needs two removes. A delegate
            /// that was never added, or null, changes nothing.
            /// </summary>
            public void remove_Paint(_DKViewEvents_PaintEventHandler
                _DKViewEvents_PaintEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    // The list is null when nothing was ever added or the last handler was already
                    // removed, so a remove at that point does nothing.
                    if (m_aEventSinkHelpers != null)
                    {
                        // Count is read once, before any removal. It is the total across all event
                        // kinds, not just Paint.
                        Size = m_aEventSinkHelpers.Count;
                        // The loop never continues after RemoveAt, so the shifted indices and the
                        // stale Size are never used.
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            // Delegate equality compares target and method, so a new delegate
                            // built from the same instance method matches the one that was added.
                            if (((_DKViewEvents_SinkHelper.m_PaintDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_PaintDelegate.Equals(_DKViewEvents_PaintEventHandler_Delegate)))
                            {
                                // The helper leaves the list before Unadvise. If Unadvise throws,
                                // the helper is already gone and the connection point is kept.
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
                                // Size is the count before removal. Above one, other helpers of
                                // any kind remain advised on this connection point, so it must
                                // stay. Example: helpers for Paint, Click and Click give Size 3;
                                // removing Paint leaves two and keeps the connection point.
                                if ((Size > 1))
                                {
                                    break;
                                }
                                // Size was 1, so the list is now empty. The connection point's RCW
                                // is released and both fields are dropped, which makes the next
                                // add run Init again.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Dropping the list with the connection point keeps the two in
                                // step, because remove methods test the list and add methods test
                                // the connection point.
                                m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
            }
            /// <summary>
            /// Same steps as add_Paint. The handler goes into the Resize field of its own sink
            /// helper and gets its own cookie.
            /// </summary>
            public void add_Resize(_DKViewEvents_ResizeEventHandler
                _DKViewEvents_ResizeEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ResizeDelegate =
                        _DKViewEvents_ResizeEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the Resize field. The connection point is released
            /// only if this was the last helper of any kind.
            /// </summary>
            public void remove_Resize(_DKViewEvents_ResizeEventHandler
                _DKViewEvents_ResizeEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ResizeDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ResizeDelegate.Equals(_DKViewEvents_ResizeEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the DisplayChange field of a new
            /// sink helper.
            /// </summary>
            public void add_DisplayChange(_DKViewEvents_DisplayChangeEventHandler
                _DKViewEvents_DisplayChangeEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_DisplayChangeDelegate =
                        _DKViewEvents_DisplayChangeEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the DisplayChange field. Only the first equal
            /// delegate is unadvised per call.
            /// </summary>
            public void remove_DisplayChange(_DKViewEvents_DisplayChangeEventHandler
                _DKViewEvents_DisplayChangeEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_DisplayChangeDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_DisplayChangeDelegate.Equals(_DKViewEvents_DisplayChangeEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the Prepaint field of a new sink
            /// helper.
            /// </summary>
            public void add_Prepaint(_DKViewEvents_PrepaintEventHandler
                _DKViewEvents_PrepaintEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_PrepaintDelegate =
                        _DKViewEvents_PrepaintEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the Prepaint field. Helpers of other kinds keep
            /// the connection point alive.
            /// </summary>
            public void remove_Prepaint(_DKViewEvents_PrepaintEventHandler
                _DKViewEvents_PrepaintEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_PrepaintDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_PrepaintDelegate.Equals(_DKViewEvents_PrepaintEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZoneMove field of a new sink
            /// helper.
            /// </summary>
            public void add_ZoneMove(_DKViewEvents_ZoneMoveEventHandler
                _DKViewEvents_ZoneMoveEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZoneMoveDelegate =
                        _DKViewEvents_ZoneMoveEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZoneMove field. Nothing happens if no
            /// subscription exists.
            /// </summary>
            public void remove_ZoneMove(_DKViewEvents_ZoneMoveEventHandler
                _DKViewEvents_ZoneMoveEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZoneMoveDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZoneMoveDelegate.Equals(_DKViewEvents_ZoneMoveEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZoneResize field of a new sink
            /// helper.
            /// </summary>
            public void add_ZoneResize(_DKViewEvents_ZoneResizeEventHandler
                _DKViewEvents_ZoneResizeEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZoneResizeDelegate =
                        _DKViewEvents_ZoneResizeEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZoneResize field. The connection point is
            /// released only when the list would become empty.
            /// </summary>
            public void remove_ZoneResize(_DKViewEvents_ZoneResizeEventHandler
                _DKViewEvents_ZoneResizeEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZoneResizeDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZoneResizeDelegate.Equals(_DKViewEvents_ZoneResizeEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZoneCreate field of a new sink
            /// helper.
            /// </summary>
            public void add_ZoneCreate(_DKViewEvents_ZoneCreateEventHandler
                _DKViewEvents_ZoneCreateEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZoneCreateDelegate =
                        _DKViewEvents_ZoneCreateEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZoneCreate field. Only the first equal
            /// delegate is unadvised per call.
            /// </summary>
            public void remove_ZoneCreate(_DKViewEvents_ZoneCreateEventHandler
                _DKViewEvents_ZoneCreateEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZoneCreateDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZoneCreateDelegate.Equals(_DKViewEvents_ZoneCreateEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZoneDelete field of a new sink
            /// helper.
            /// </summary>
            public void add_ZoneDelete(_DKViewEvents_ZoneDeleteEventHandler
                _DKViewEvents_ZoneDeleteEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZoneDeleteDelegate =
                        _DKViewEvents_ZoneDeleteEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZoneDelete field. Helpers of other kinds keep
            /// the connection point alive.
            /// </summary>
            public void remove_ZoneDelete(_DKViewEvents_ZoneDeleteEventHandler
                _DKViewEvents_ZoneDeleteEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZoneDeleteDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZoneDeleteDelegate.Equals(_DKViewEvents_ZoneDeleteEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZoneClick field of a new sink
            /// helper.
            /// </summary>
            public void add_ZoneClick(_DKViewEvents_ZoneClickEventHandler
                _DKViewEvents_ZoneClickEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZoneClickDelegate =
                        _DKViewEvents_ZoneClickEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZoneClick field. Nothing happens if no
            /// subscription exists.
            /// </summary>
            public void remove_ZoneClick(_DKViewEvents_ZoneClickEventHandler
                _DKViewEvents_ZoneClickEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZoneClickDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZoneClickDelegate.Equals(_DKViewEvents_ZoneClickEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZonePreDelete field of a new
            /// sink helper.
            /// </summary>
            public void add_ZonePreDelete(_DKViewEvents_ZonePreDeleteEventHandler
                _DKViewEvents_ZonePreDeleteEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZonePreDeleteDelegate =
                        _DKViewEvents_ZonePreDeleteEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZonePreDelete field. The connection point is
            /// released only when the list would become empty.
            /// </summary>
            public void remove_ZonePreDelete(_DKViewEvents_ZonePreDeleteEventHandler
                _DKViewEvents_ZonePreDeleteEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZonePreDeleteDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZonePreDeleteDelegate.Equals(_DKViewEvents_ZonePreDeleteEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the ZoneDblClick field of a new sink
            /// helper.
            /// </summary>
            public void add_ZoneDblClick(_DKViewEvents_ZoneDblClickEventHandler
                _DKViewEvents_ZoneDblClickEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ZoneDblClickDelegate =
                        _DKViewEvents_ZoneDblClickEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the ZoneDblClick field. Only the first equal
            /// delegate is unadvised per call.
            /// </summary>
            public void remove_ZoneDblClick(_DKViewEvents_ZoneDblClickEventHandler
                _DKViewEvents_ZoneDblClickEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ZoneDblClickDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ZoneDblClickDelegate.Equals(_DKViewEvents_ZoneDblClickEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the MouseMoveActual field of a new
            /// sink helper.
            /// </summary>
            public void add_MouseMoveActual(_DKViewEvents_MouseMoveActualEventHandler
                _DKViewEvents_MouseMoveActualEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_MouseMoveActualDelegate =
                        _DKViewEvents_MouseMoveActualEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the MouseMoveActual field. A MouseMove handler is
            /// a separate field and is never matched here.
            /// </summary>
            public void remove_MouseMoveActual(_DKViewEvents_MouseMoveActualEventHandler
                _DKViewEvents_MouseMoveActualEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_MouseMoveActualDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_MouseMoveActualDelegate.Equals(_DKViewEvents_MouseMoveActualEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the Click field of a new sink
            /// helper.
            /// </summary>
            public void add_Click(_DKViewEvents_ClickEventHandler
                _DKViewEvents_ClickEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_ClickDelegate =
                        _DKViewEvents_ClickEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the Click field. ZoneClick and DblClick helpers
            /// are never matched here.
            /// </summary>
            public void remove_Click(_DKViewEvents_ClickEventHandler
                _DKViewEvents_ClickEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_ClickDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_ClickDelegate.Equals(_DKViewEvents_ClickEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the DblClick field of a new sink
            /// helper.
            /// </summary>
            public void add_DblClick(_DKViewEvents_DblClickEventHandler
                _DKViewEvents_DblClickEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_DblClickDelegate =
                        _DKViewEvents_DblClickEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the DblClick field. Helpers of other kinds keep
            /// the connection point alive.
            /// </summary>
            public void remove_DblClick(_DKViewEvents_DblClickEventHandler
                _DKViewEvents_DblClickEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_DblClickDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_DblClickDelegate.Equals(_DKViewEvents_DblClickEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the KeyDown field of a new sink
            /// helper.
            /// </summary>
            public void add_KeyDown(_DKViewEvents_KeyDownEventHandler
                _DKViewEvents_KeyDownEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_KeyDownDelegate =
                        _DKViewEvents_KeyDownEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the KeyDown field. Nothing happens if no
            /// subscription exists.
            /// </summary>
            public void remove_KeyDown(_DKViewEvents_KeyDownEventHandler
                _DKViewEvents_KeyDownEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_KeyDownDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_KeyDownDelegate.Equals(_DKViewEvents_KeyDownEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the KeyPress field of a new sink
            /// helper.
            /// </summary>
            public void add_KeyPress(_DKViewEvents_KeyPressEventHandler
                _DKViewEvents_KeyPressEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_KeyPressDelegate =
                        _DKViewEvents_KeyPressEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the KeyPress field. Only the first equal delegate
            /// is unadvised per call.
            /// </summary>
            public void remove_KeyPress(_DKViewEvents_KeyPressEventHandler
                _DKViewEvents_KeyPressEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_KeyPressDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_KeyPressDelegate.Equals(_DKViewEvents_KeyPressEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the KeyUp field of a new sink
            /// helper.
            /// </summary>
            public void add_KeyUp(_DKViewEvents_KeyUpEventHandler
                _DKViewEvents_KeyUpEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_KeyUpDelegate =
                        _DKViewEvents_KeyUpEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the KeyUp field. The connection point is released
            /// only when the list would become empty.
            /// </summary>
            public void remove_KeyUp(_DKViewEvents_KeyUpEventHandler
                _DKViewEvents_KeyUpEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_KeyUpDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_KeyUpDelegate.Equals(_DKViewEvents_KeyUpEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the MouseDown field of a new sink
            /// helper.
            /// </summary>
            public void add_MouseDown(_DKViewEvents_MouseDownEventHandler
                _DKViewEvents_MouseDownEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_MouseDownDelegate =
                        _DKViewEvents_MouseDownEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the MouseDown field. Helpers of other kinds keep
            /// the connection point alive.
            /// </summary>
            public void remove_MouseDown(_DKViewEvents_MouseDownEventHandler
                _DKViewEvents_MouseDownEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_MouseDownDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_MouseDownDelegate.Equals(_DKViewEvents_MouseDownEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the MouseMove field of a new sink
            /// helper.
            /// </summary>
            public void add_MouseMove(_DKViewEvents_MouseMoveEventHandler
                _DKViewEvents_MouseMoveEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_MouseMoveDelegate =
                        _DKViewEvents_MouseMoveEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the MouseMove field. A MouseMoveActual handler is
            /// a separate field and is never matched here.
            /// </summary>
            public void remove_MouseMove(_DKViewEvents_MouseMoveEventHandler
                _DKViewEvents_MouseMoveEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_MouseMoveDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_MouseMoveDelegate.Equals(_DKViewEvents_MouseMoveEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            /// Same steps as add_Paint, storing the handler in the MouseUp field of a new sink
            /// helper.
            /// </summary>
            public void add_MouseUp(_DKViewEvents_MouseUpEventHandler
                _DKViewEvents_MouseUpEventHandler_Delegate)
            {
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                int dwCookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    _DKViewEvents_SinkHelper =
                        new _DKViewEvents_SinkHelper();
                    dwCookie = 0;
                    m_ConnectionPoint.Advise(_DKViewEvents_SinkHelper, out
                        dwCookie);
                    _DKViewEvents_SinkHelper.m_dwCookie = dwCookie;
                    _DKViewEvents_SinkHelper.m_MouseUpDelegate =
                        _DKViewEvents_MouseUpEventHandler_Delegate;
                    m_aEventSinkHelpers.Add(_DKViewEvents_SinkHelper);
                }
            }
            /// <summary>
            /// Same as remove_Paint, matching on the MouseUp field. Nothing happens if no
            /// subscription exists.
            /// </summary>
            public void remove_MouseUp(_DKViewEvents_MouseUpEventHandler
                _DKViewEvents_MouseUpEventHandler_Delegate)
            {
                int Size;
                int Index;
                _DKViewEvents_SinkHelper _DKViewEvents_SinkHelper;
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        Size = m_aEventSinkHelpers.Count;
                        for (Index = 0; Index < Size; Index = Index + 1)
                        {
                            _DKViewEvents_SinkHelper =
                                ((_DKViewEvents_SinkHelper)(m_aEventSinkHelpers[Index]));
                            if (((_DKViewEvents_SinkHelper.m_MouseUpDelegate !=
                                        null)
                                        && _DKViewEvents_SinkHelper.m_MouseUpDelegate.Equals(_DKViewEvents_MouseUpEventHandler_Delegate)))
                            {
                                m_aEventSinkHelpers.RemoveAt(Index);
                                m_ConnectionPoint.Unadvise(_DKViewEvents_SinkHelper.m_dwCookie);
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
            ///Constructor
            ///</summary>
            ///<param name="RCW">
            ///The associated RCW object for the connectionpoint.
            ///</param>
            public _DKViewEvents_EventProvider(System.Object RCW)
            {
                // The cast throws InvalidCastException if RCW does not implement
                // IConnectionPointContainer. No connection point is looked up here; that waits for
                // the first add.
                m_ConnectionPointContainer =
                    ((IConnectionPointContainer)(RCW));
            }
            /// <summary>
            /// Runs the finalization cleanup now, then tells the GC to skip the finalizer so the
            /// same cleanup does not run a second time.
            /// </summary>
            public void Dispose()
            {
                Cleanup();
                System.GC.SuppressFinalize(this);
            }
        }
}
