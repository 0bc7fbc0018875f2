/*
 * Declares the twenty events of the KView source interface as add and remove methods, one pair per
 * event in the same order. Each method takes the delegate type whose parameters match that event's
 * member in the source interface. A client starts hearing an event by adding a handler and stops
 * by removing the same delegate, as the example program does with Click.
 */
namespace KViewLib {

    /// <summary>
    /// The events of the KView control as add and remove members, in the form the event provider
    /// implements them: one pair per event of the source interface.
    /// </summary>
    public interface _DKViewEvents_Event
    {
        /// <summary>
        /// Paint through DblClick take handlers with no parameters.
        /// </summary>
        void add_Paint(_DKViewEvents_PaintEventHandler handler);
        void remove_Paint(_DKViewEvents_PaintEventHandler handler);
        void add_Resize(_DKViewEvents_ResizeEventHandler handler);
        void remove_Resize(_DKViewEvents_ResizeEventHandler handler);
        void add_DisplayChange(_DKViewEvents_DisplayChangeEventHandler handler);
        void remove_DisplayChange(_DKViewEvents_DisplayChangeEventHandler handler);
        void add_Prepaint(_DKViewEvents_PrepaintEventHandler handler);
        void remove_Prepaint(_DKViewEvents_PrepaintEventHandler handler);
        void add_ZoneMove(_DKViewEvents_ZoneMoveEventHandler handler);
        void remove_ZoneMove(_DKViewEvents_ZoneMoveEventHandler handler);
        void add_ZoneResize(_DKViewEvents_ZoneResizeEventHandler handler);
        void remove_ZoneResize(_DKViewEvents_ZoneResizeEventHandler handler);
        void add_ZoneCreate(_DKViewEvents_ZoneCreateEventHandler handler);
        void remove_ZoneCreate(_DKViewEvents_ZoneCreateEventHandler handler);
        void add_ZoneDelete(_DKViewEvents_ZoneDeleteEventHandler handler);
        void remove_ZoneDelete(_DKViewEvents_ZoneDeleteEventHandler handler);
        void add_ZoneClick(_DKViewEvents_ZoneClickEventHandler handler);
        void remove_ZoneClick(_DKViewEvents_ZoneClickEventHandler handler);
        void add_ZonePreDelete(_DKViewEvents_ZonePreDeleteEventHandler handler);
        void remove_ZonePreDelete(_DKViewEvents_ZonePreDeleteEventHandler handler);
        void add_ZoneDblClick(_DKViewEvents_ZoneDblClickEventHandler handler);
        void remove_ZoneDblClick(_DKViewEvents_ZoneDblClickEventHandler handler);
        /// <summary>
        /// MouseMoveActual carries no arguments, unlike MouseMove below, which passes button, shift
        /// and coordinates.
        /// </summary>
        void add_MouseMoveActual(_DKViewEvents_MouseMoveActualEventHandler handler);
        void remove_MouseMoveActual(_DKViewEvents_MouseMoveActualEventHandler handler);
        /// <summary>
        /// The example keeps each handler in a variable so that the same delegate instance can be
        /// passed to remove_Click.
        /// </summary>
        void add_Click(_DKViewEvents_ClickEventHandler handler);
        void remove_Click(_DKViewEvents_ClickEventHandler handler);
        void add_DblClick(_DKViewEvents_DblClickEventHandler handler);
        void remove_DblClick(_DKViewEvents_DblClickEventHandler handler);
        /// <summary>
        /// Key handlers receive KeyCode and KeyAscii by ref, so a handler can assign a new value;
        /// Shift is passed by value.
        /// </summary>
        void add_KeyDown(_DKViewEvents_KeyDownEventHandler handler);
        void remove_KeyDown(_DKViewEvents_KeyDownEventHandler handler);
        void add_KeyPress(_DKViewEvents_KeyPressEventHandler handler);
        void remove_KeyPress(_DKViewEvents_KeyPressEventHandler handler);
        void add_KeyUp(_DKViewEvents_KeyUpEventHandler handler);
        void remove_KeyUp(_DKViewEvents_KeyUpEventHandler handler);
        /// <summary>
        /// Mouse handlers get Button and Shift as short and the x, y coordinates as int.
        /// </summary>
        void add_MouseDown(_DKViewEvents_MouseDownEventHandler handler);
        void remove_MouseDown(_DKViewEvents_MouseDownEventHandler handler);
        void add_MouseMove(_DKViewEvents_MouseMoveEventHandler handler);
        void remove_MouseMove(_DKViewEvents_MouseMoveEventHandler handler);
        void add_MouseUp(_DKViewEvents_MouseUpEventHandler handler);
        void remove_MouseUp(_DKViewEvents_MouseUpEventHandler handler);
    }
}
