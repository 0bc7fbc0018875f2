using System;
using KView;
using KViewLib;

// Handlers added through the event provider over the KView stand-in: a raised Click reaches each
// of them, and a removed handler no longer hears it.
static class Program
{
    static void Main()
    {
        var control = new KViewControl();
        var events = new _DKViewEvents_EventProvider(control);
        _DKViewEvents_ClickEventHandler first = () => Console.WriteLine("  first handler: Click");
        _DKViewEvents_ClickEventHandler second = () => Console.WriteLine("  second handler: Click");
        events.add_Click(first);
        events.add_Click(second);
        Console.WriteLine("Click with both handlers added:");
        control.Fire("Click");
        events.remove_Click(first);
        Console.WriteLine("Click after removing the first:");
        control.Fire("Click");
        events.remove_Click(second);
        Console.WriteLine("Click after removing the second:");
        control.Fire("Click");
        events.Dispose();
    }
}
