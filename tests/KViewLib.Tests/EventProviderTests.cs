/*
 * Tests _DKViewEvents_EventProvider against a KViewControl by adding and removing Click and Paint
 * handlers and firing events through control.Fire. The heard list records which handlers ran, and
 * the control's Cookies and Lookups show the advise, unadvise and connection-point lookup calls
 * the provider made. xUnit builds a new class instance for each test, so each test starts with its
 * own control and an empty list.
 */
using System.Collections.Generic;
using KView;
using Xunit;

namespace KViewLib.Tests
{
    // The rules of _DKViewEvents_EventProvider as its comments state them, over the KView stand-in.
    // Every provider is disposed: under Mono, finalizing one that still holds subscriptions can
    // abort the runtime, as Mono may finalize the connection point's COM wrapper first.
    public class EventProviderTests
    {
        private readonly KViewControl control = new KViewControl();
        /// <summary>
        /// Handler names in the order they ran, compared after each Fire.
        /// </summary>
        private readonly List<string> heard = new List<string>();

        [Fact]
        public void EachAddAdvisesOnItsOwn_RemoveTakesTheFirstMatchAndUnadvisesIt()
        {
            using (var events = new _DKViewEvents_EventProvider(control))
            {
                // The same delegate instance is added twice, so a removal has two equal entries to
                // choose between.
                _DKViewEvents_ClickEventHandler onClick = () => heard.Add("Click");
                events.add_Click(onClick);
                events.add_Click(onClick);
                control.Fire("Click");
                Assert.Equal(new[] { "Click", "Click" }, heard);
                // Two adds advise twice, giving cookies 1 and 2, and one Fire runs the handler
                // once per advise.
                Assert.Equal(new[] { 1, 2 }, control.Cookies);

                // Only the first matching entry is removed, so cookie 1 is unadvised and cookie 2
                // stays, and the next Fire runs the handler once.
                events.remove_Click(onClick);
                Assert.Equal(new[] { 2 }, control.Cookies);
                heard.Clear();
                control.Fire("Click");
                Assert.Equal(new[] { "Click" }, heard);
            }
        }

        [Fact]
        public void AllKindsShareOnePoint_LastRemoveReleasesIt_NextAddStartsAgain()
        {
            using (var events = new _DKViewEvents_EventProvider(control))
            {
                _DKViewEvents_PaintEventHandler onPaint = () => heard.Add("Paint");
                _DKViewEvents_ClickEventHandler onClick = () => heard.Add("Click");
                events.add_Paint(onPaint);
                events.add_Click(onClick);
                // Paint then Click look the connection point up only once, because both kinds
                // share it.
                Assert.Equal(1, control.Lookups);

                // Removing Click while Paint remains keeps the point, so Paint still fires.
                events.remove_Click(onClick);
                control.Fire("Paint");
                Assert.Equal(new[] { "Paint" }, heard);

                events.remove_Paint(onPaint);
                events.add_Click(onClick);
                // Paint was the last handler, so removing it released the point, and this add
                // looks it up again: Lookups goes from 1 to 2.
                Assert.Equal(2, control.Lookups);
                control.Fire("Click");
                Assert.Equal(new[] { "Paint", "Click" }, heard);
            }
        }

        [Fact]
        public void DisposeUnadvisesEveryHelper()
        {
            // Disposed by hand rather than in a using block, so the assertion runs after Dispose
            // has unadvised both handlers.
            var events = new _DKViewEvents_EventProvider(control);
            events.add_Paint(() => heard.Add("Paint"));
            events.add_Click(() => heard.Add("Click"));
            events.Dispose();
            Assert.Empty(control.Cookies);
        }
    }
}
