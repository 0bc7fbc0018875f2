// Stand-in for the KView imaging ActiveX control, which is a COM object that can't be had here.
// Only its connection-point container: FindConnectionPoint for the _DKViewEvents IID, Advise with
// cookies, Unadvise, and Fire, which raises an event on each advised sink as the control would.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace KView
{
    public class KViewControl : IConnectionPointContainer
    {
        public static readonly Guid EventsIid = new Guid("9E0EC5A2-23FD-11CF-AFBE-00AA006B77CB");

        private readonly EventsConnectionPoint point;

        public KViewControl()
        {
            point = new EventsConnectionPoint();
        }

        /// <summary>How many times a connection point was looked up.</summary>
        public int Lookups { get; private set; }

        /// <summary>Cookies of the sinks advised now, in order.</summary>
        public int[] Cookies
        {
            get { return point.Sinks.Keys.OrderBy(c => c).ToArray(); }
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotImplementedException();
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != EventsIid)
            {
                throw new COMException("CONNECT_E_NOCONNECTION", unchecked((int)0x80040200));
            }
            Lookups++;
            // Handed out as a COM object, as the control does, so that the caller can release it
            // with Marshal.ReleaseComObject.
            IntPtr unknown = Marshal.GetIUnknownForObject(point);
            try
            {
                ppCP = (IConnectionPoint)Marshal.GetTypedObjectForIUnknown(unknown, typeof(ComConnectionPoint));
            }
            finally
            {
                Marshal.Release(unknown);
            }
        }

        /// <summary>Raises the named event of _DKViewEvents on every advised sink.</summary>
        public void Fire(string eventName, params object[] args)
        {
            foreach (int cookie in Cookies)
            {
                KeyValuePair<object, Type> sink = point.Sinks[cookie];
                sink.Value.GetMethod(eventName).Invoke(sink.Key, args);
            }
        }

        // The class the connection point's COM wrapper is typed as; it is never created itself.
        [ComImport, Guid("B37A9DB4-106D-4FDD-BE13-3E9CBC59100D")]
        private class ComConnectionPoint
        {
        }

        [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
        public class EventsConnectionPoint : IConnectionPoint
        {
            private int lastCookie;
            internal readonly Dictionary<int, KeyValuePair<object, Type>> Sinks = new Dictionary<int, KeyValuePair<object, Type>>();

            public void GetConnectionInterface(out Guid pIID)
            {
                throw new NotImplementedException();
            }

            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
            {
                throw new NotImplementedException();
            }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                Type events = pUnkSink.GetType().GetInterfaces().FirstOrDefault(i => i.GUID == EventsIid);
                if (events == null)
                {
                    throw new COMException("CONNECT_E_CANNOTCONNECT", unchecked((int)0x80040202));
                }
                pdwCookie = ++lastCookie;
                Sinks.Add(pdwCookie, new KeyValuePair<object, Type>(pUnkSink, events));
            }

            public void Unadvise(int dwCookie)
            {
                if (!Sinks.Remove(dwCookie))
                {
                    throw new COMException("CONNECT_E_NOCONNECTION", unchecked((int)0x80040200));
                }
            }

            public void EnumConnections(out IEnumConnections ppEnum)
            {
                throw new NotImplementedException();
            }
        }
    }
}
