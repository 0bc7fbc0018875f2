namespace KViewLib {
    using System;
    using System.Runtime.InteropServices;

    internal sealed partial class _DKViewEvents_EventProvider
        {
            /// <summary>
            /// The finalizer that Dispose relies on. It and Dispose run the same cleanup.
            /// </summary>
            ~_DKViewEvents_EventProvider()
            {
                Cleanup();
            }
            /// <summary>
            /// Under the lock, unadvises every helper still in the list and releases the connection
            /// point. Errors are swallowed, because this also runs on the finalizer thread.
            /// </summary>
            private void Cleanup()
            {
                lock (this)
                {
                    try
                    {
                        if (m_ConnectionPoint != null)
                        {
                            foreach (_DKViewEvents_SinkHelper helper in m_aEventSinkHelpers)
                            {
                                m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }
}
