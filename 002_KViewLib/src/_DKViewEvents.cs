namespace KViewLib {
    using System.Runtime.InteropServices;

    /// <summary>
    /// The KView control's source interface: the sink that Advise accepts implements it, and the
    /// control calls these members to raise its events. The IID is the one Init asks the container for.
    /// Click, DblClick, Key* and Mouse* are the standard stock events of a control, with their usual
    /// arguments; nothing in this code base shows arguments for the control's own events.
    /// </summary>
    [ComVisible(true)]
    [Guid("9E0EC5A2-23FD-11CF-AFBE-00AA006B77CB")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DKViewEvents
    {
        void Paint();
        void Resize();
        void DisplayChange();
        void Prepaint();
        void ZoneMove();
        void ZoneResize();
        void ZoneCreate();
        void ZoneDelete();
        void ZoneClick();
        void ZonePreDelete();
        void ZoneDblClick();
        void MouseMoveActual();
        void Click();
        void DblClick();
        void KeyDown(ref short KeyCode, short Shift);
        void KeyPress(ref short KeyAscii);
        void KeyUp(ref short KeyCode, short Shift);
        void MouseDown(short Button, short Shift, int x, int y);
        void MouseMove(short Button, short Shift, int x, int y);
        void MouseUp(short Button, short Shift, int x, int y);
    }

    public delegate void _DKViewEvents_PaintEventHandler();
    public delegate void _DKViewEvents_ResizeEventHandler();
    public delegate void _DKViewEvents_DisplayChangeEventHandler();
    public delegate void _DKViewEvents_PrepaintEventHandler();
    public delegate void _DKViewEvents_ZoneMoveEventHandler();
    public delegate void _DKViewEvents_ZoneResizeEventHandler();
    public delegate void _DKViewEvents_ZoneCreateEventHandler();
    public delegate void _DKViewEvents_ZoneDeleteEventHandler();
    public delegate void _DKViewEvents_ZoneClickEventHandler();
    public delegate void _DKViewEvents_ZonePreDeleteEventHandler();
    public delegate void _DKViewEvents_ZoneDblClickEventHandler();
    public delegate void _DKViewEvents_MouseMoveActualEventHandler();
    public delegate void _DKViewEvents_ClickEventHandler();
    public delegate void _DKViewEvents_DblClickEventHandler();
    public delegate void _DKViewEvents_KeyDownEventHandler(ref short KeyCode, short Shift);
    public delegate void _DKViewEvents_KeyPressEventHandler(ref short KeyAscii);
    public delegate void _DKViewEvents_KeyUpEventHandler(ref short KeyCode, short Shift);
    public delegate void _DKViewEvents_MouseDownEventHandler(short Button, short Shift, int x, int y);
    public delegate void _DKViewEvents_MouseMoveEventHandler(short Button, short Shift, int x, int y);
    public delegate void _DKViewEvents_MouseUpEventHandler(short Button, short Shift, int x, int y);
}
