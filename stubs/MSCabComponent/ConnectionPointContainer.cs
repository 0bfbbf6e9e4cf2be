// Stand-in for the COM CAB packing component (a registered COM server that can't be had here):
// a managed connection-point container with one connection point for _IMSCabEvents, so that
// USECABLib's event provider can advise and unadvise its sinks, and the component's events can be
// raised on every advised sink.
namespace MSCabComponent
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using USECABLib;

    public class ConnectionPointContainer : UCOMIConnectionPointContainer
    {
        private readonly ConnectionPoint m_point = new ConnectionPoint();

        public int AdvisedCount { get { return m_point.Sinks.Count; } }

        public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
        {
            if (riid != typeof(_IMSCabEvents).GUID)
                throw new COMException("No such connection point", unchecked((int)0x80040200));
            ppCP = m_point;
        }

        public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum)
        {
            throw new NotSupportedException();
        }

        /// <summary>Calls the event on every advised sink, as the component does.</summary>
        public void Raise(Action<_IMSCabEvents> call)
        {
            foreach (object sink in new List<object>(m_point.Sinks.Values))
                call((_IMSCabEvents)sink);
        }

        private class ConnectionPoint : UCOMIConnectionPoint
        {
            public readonly Dictionary<int, object> Sinks = new Dictionary<int, object>();
            private int m_nextCookie = 1;

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                pdwCookie = m_nextCookie++;
                Sinks.Add(pdwCookie, pUnkSink);
            }

            public void Unadvise(int dwCookie)
            {
                if (!Sinks.Remove(dwCookie))
                    throw new COMException("Not advised", unchecked((int)0x80040200));
            }

            public void GetConnectionInterface(out Guid pIID) { pIID = typeof(_IMSCabEvents).GUID; }
            public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC) { throw new NotSupportedException(); }
            public void EnumConnections(out UCOMIEnumConnections ppEnum) { throw new NotSupportedException(); }
        }
    }
}
