/*
 * Relays every call the COM event source makes on the _DKViewEvents interface to the delegate
 * field of the same name, so a .NET handler runs when the control raises that event. Each method
 * tests its field for null first, so an event nobody subscribed to returns at once without effect.
 * The public fields are the state shared with the event provider: it fills in the delegate and the
 * cookie, and its Cleanup reads m_dwCookie to Unadvise this helper. ClassInterfaceType.None keeps
 * COM from generating a class interface, so callers reach the object only through _DKViewEvents.
 */
namespace KViewLib {
    using System.Runtime.InteropServices;

    /// <summary>
    /// The sink the event provider advises, one per added handler. It carries the cookie of its
    /// Advise and one delegate; each event of the source interface calls its own delegate when set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _DKViewEvents_SinkHelper : _DKViewEvents
    {
        /// <summary>
        /// Set from the connection point's Advise for this helper; Cleanup hands it back to
        /// Unadvise and swallows any failure there, so a wrong value would leave the sink advised
        /// without any error being seen.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Null means no handler for Paint, and Paint then returns without doing anything; each
        /// delegate field below follows the same rule for its own event.
        /// </summary>
        public _DKViewEvents_PaintEventHandler m_PaintDelegate;
        public _DKViewEvents_ResizeEventHandler m_ResizeDelegate;
        public _DKViewEvents_DisplayChangeEventHandler m_DisplayChangeDelegate;
        public _DKViewEvents_PrepaintEventHandler m_PrepaintDelegate;
        public _DKViewEvents_ZoneMoveEventHandler m_ZoneMoveDelegate;
        public _DKViewEvents_ZoneResizeEventHandler m_ZoneResizeDelegate;
        public _DKViewEvents_ZoneCreateEventHandler m_ZoneCreateDelegate;
        public _DKViewEvents_ZoneDeleteEventHandler m_ZoneDeleteDelegate;
        public _DKViewEvents_ZoneClickEventHandler m_ZoneClickDelegate;
        public _DKViewEvents_ZonePreDeleteEventHandler m_ZonePreDeleteDelegate;
        public _DKViewEvents_ZoneDblClickEventHandler m_ZoneDblClickDelegate;
        public _DKViewEvents_MouseMoveActualEventHandler m_MouseMoveActualDelegate;
        public _DKViewEvents_ClickEventHandler m_ClickDelegate;
        public _DKViewEvents_DblClickEventHandler m_DblClickDelegate;
        public _DKViewEvents_KeyDownEventHandler m_KeyDownDelegate;
        public _DKViewEvents_KeyPressEventHandler m_KeyPressDelegate;
        public _DKViewEvents_KeyUpEventHandler m_KeyUpDelegate;
        public _DKViewEvents_MouseDownEventHandler m_MouseDownDelegate;
        public _DKViewEvents_MouseMoveEventHandler m_MouseMoveDelegate;
        public _DKViewEvents_MouseUpEventHandler m_MouseUpDelegate;

        /// <summary>
        /// Like every argument-less method down to DblClick, this only tells the handler that the
        /// event fired and carries no data about it.
        /// </summary>
        public void Paint()
        {
            if (m_PaintDelegate != null)
            {
                m_PaintDelegate();
            }
        }

        public void Resize()
        {
            if (m_ResizeDelegate != null)
            {
                m_ResizeDelegate();
            }
        }

        public void DisplayChange()
        {
            if (m_DisplayChangeDelegate != null)
            {
                m_DisplayChangeDelegate();
            }
        }

        public void Prepaint()
        {
            if (m_PrepaintDelegate != null)
            {
                m_PrepaintDelegate();
            }
        }

        public void ZoneMove()
        {
            if (m_ZoneMoveDelegate != null)
            {
                m_ZoneMoveDelegate();
            }
        }

        public void ZoneResize()
        {
            if (m_ZoneResizeDelegate != null)
            {
                m_ZoneResizeDelegate();
            }
        }

        public void ZoneCreate()
        {
            if (m_ZoneCreateDelegate != null)
            {
                m_ZoneCreateDelegate();
            }
        }

        public void ZoneDelete()
        {
            if (m_ZoneDeleteDelegate != null)
            {
                m_ZoneDeleteDelegate();
            }
        }

        public void ZoneClick()
        {
            if (m_ZoneClickDelegate != null)
            {
                m_ZoneClickDelegate();
            }
        }

        public void ZonePreDelete()
        {
            if (m_ZonePreDeleteDelegate != null)
            {
                m_ZonePreDeleteDelegate();
            }
        }

        public void ZoneDblClick()
        {
            if (m_ZoneDblClickDelegate != null)
            {
                m_ZoneDblClickDelegate();
            }
        }

        public void MouseMoveActual()
        {
            if (m_MouseMoveActualDelegate != null)
            {
                m_MouseMoveActualDelegate();
            }
        }

        public void Click()
        {
            if (m_ClickDelegate != null)
            {
                m_ClickDelegate();
            }
        }

        public void DblClick()
        {
            if (m_DblClickDelegate != null)
            {
                m_DblClickDelegate();
            }
        }

        /// <summary>
        /// KeyCode is passed by reference straight through to the handler, so a value the handler
        /// writes into it reaches the COM caller through the ref parameter; with no handler it goes
        /// back unchanged. Shift is passed by value.
        /// </summary>
        public void KeyDown(ref short KeyCode, short Shift)
        {
            if (m_KeyDownDelegate != null)
            {
                m_KeyDownDelegate(ref KeyCode, Shift);
            }
        }

        /// <summary>
        /// Same by-reference pass-through as KeyDown: the handler may replace KeyAscii, and the
        /// replaced value is what the caller sees after the call returns.
        /// </summary>
        public void KeyPress(ref short KeyAscii)
        {
            if (m_KeyPressDelegate != null)
            {
                m_KeyPressDelegate(ref KeyAscii);
            }
        }

        public void KeyUp(ref short KeyCode, short Shift)
        {
            if (m_KeyUpDelegate != null)
            {
                m_KeyUpDelegate(ref KeyCode, Shift);
            }
        }

        /// <summary>
        /// Button, Shift and the coordinates x and y go to the handler unchanged; MouseMove and
        /// MouseUp below pass them the same way.
        /// </summary>
        public void MouseDown(short Button, short Shift, int x, int y)
        {
            if (m_MouseDownDelegate != null)
            {
                m_MouseDownDelegate(Button, Shift, x, y);
            }
        }

        public void MouseMove(short Button, short Shift, int x, int y)
        {
            if (m_MouseMoveDelegate != null)
            {
                m_MouseMoveDelegate(Button, Shift, x, y);
            }
        }

        public void MouseUp(short Button, short Shift, int x, int y)
        {
            if (m_MouseUpDelegate != null)
            {
                m_MouseUpDelegate(Button, Shift, x, y);
            }
        }
    }
}
