// Stand-in for the Inventor interop assembly (not the real thing). There is no COM on Mono, so this
// plain managed object plays the application's side of the connection points that 007's event
// providers use: FindConnectionPoint hands out one connection point per interface id, Advise keeps
// the sink and returns a cookie, Unadvise drops it, and Raise calls the sinks connected for one
// sink interface, as the application does when it fires an event.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices.ComTypes;

namespace Inventor
{
    public class StandInEventSource : IConnectionPointContainer
    {
        private readonly Dictionary<Guid, ConnectionPoint> m_connectionPoints = new Dictionary<Guid, ConnectionPoint>();

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            ConnectionPoint connectionPoint;
            if (!m_connectionPoints.TryGetValue(riid, out connectionPoint))
            {
                connectionPoint = new ConnectionPoint(this, riid);
                m_connectionPoints.Add(riid, connectionPoint);
            }
            ppCP = connectionPoint;
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// The sinks advised on the connection point of TSink's interface id, in the order advised.
        /// </summary>
        public List<TSink> Sinks<TSink>()
        {
            ConnectionPoint connectionPoint;
            if (!m_connectionPoints.TryGetValue(typeof(TSink).GUID, out connectionPoint))
            {
                return new List<TSink>();
            }
            return connectionPoint.Sinks.Values.Cast<TSink>().ToList();
        }

        public void Raise<TSink>(Action<TSink> call)
        {
            foreach (TSink sink in Sinks<TSink>())
            {
                call(sink);
            }
        }

        private sealed class ConnectionPoint : IConnectionPoint
        {
            private readonly IConnectionPointContainer m_container;
            private readonly Guid m_iid;
            private int m_lastCookie;

            public readonly SortedDictionary<int, object> Sinks = new SortedDictionary<int, object>();

            public ConnectionPoint(IConnectionPointContainer container, Guid iid)
            {
                m_container = container;
                m_iid = iid;
            }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                pdwCookie = ++m_lastCookie;
                Sinks.Add(pdwCookie, pUnkSink);
            }

            public void Unadvise(int dwCookie)
            {
                if (!Sinks.Remove(dwCookie))
                {
                    throw new ArgumentException("No sink is advised with this cookie.", "dwCookie");
                }
            }

            public void GetConnectionInterface(out Guid pIID)
            {
                pIID = m_iid;
            }

            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
            {
                ppCPC = m_container;
            }

            public void EnumConnections(out IEnumConnections ppEnum)
            {
                throw new NotSupportedException();
            }
        }
    }
}
