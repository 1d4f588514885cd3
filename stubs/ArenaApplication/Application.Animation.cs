// Part of the simulation program's stand-in: what the 3D animation (part 017) calls on the application through its
// own, fuller copy of the automation interfaces (IArenaApp), and the connection point of its status notification
// events (IArenaEvents): an advised sink gets every notification the program raises.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices.ComTypes;
using Sdp = ELDENIA.Arena.SimanDataProvider;

namespace ArenaApplication
{
    public partial class Application : Sdp.IArenaApp, IConnectionPointContainer
    {
        private bool m_visible = true;

        string Sdp.IArenaApp.Name { get { return "Arena"; } }
        string Sdp.IArenaApp.FullName { get { return typeof(Application).Assembly.Location; } }
        Sdp.IModel Sdp.IArenaApp.ActiveModel { get { return (Model)ActiveModel; } }
        int Sdp.IArenaApp.Version { get { return Version; } }
        bool Sdp.IArenaApp.Visible { get { return m_visible; } set { m_visible = value; } }
        bool Sdp.IArenaApp.HasOptQuestLicense { get { return HasOptQuestLicense; } }
        Sdp.IVisualization Sdp.IArenaApp.Visualization { get { return ((Model)ActiveModel).Visualization; } }
        void Sdp.IArenaApp.Activate() { }
        void Sdp.IArenaApp.EventFilter(Sdp.smEventFilterOption nOption, int nValue) { EventFilter((Arena.smEventFilterOption)(int)nOption, nValue); }
        Sdp.IVisualization Sdp.IArenaApp.GetVisualization(Sdp.IModel model) { return ((Model)model).Visualization; }

        /// <summary>
        /// Throws NotSupportedException in this stub, whereas the COM interface hands back an
        /// enumerator of the connection points.
        /// </summary>
        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw NotInStandIn(); }

        /// <summary>The application's one connection point: its status notifications (IArenaEvents).</summary>
        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(Sdp.IArenaEvents).GUID)
                throw new System.Runtime.InteropServices.COMException("No such connection point.", unchecked((int)0x80040200));
            ppCP = new StatusConnectionPoint(this);
        }

        private sealed class StatusConnectionPoint : IConnectionPoint
        {
            private static readonly Dictionary<int, Arena.IArenaEvents_StatusNotificationEventHandler> s_sinks = new Dictionary<int, Arena.IArenaEvents_StatusNotificationEventHandler>();
            private static int s_lastCookie;
            private readonly Application m_app;

            public StatusConnectionPoint(Application app) { m_app = app; }

            public void Advise(object pUnkSink, out int pdwCookie)
            {
                Sdp.IArenaEvents sink = (Sdp.IArenaEvents)pUnkSink;
                Arena.IArenaEvents_StatusNotificationEventHandler handler = (nType, nInfo, sText) => sink.StatusNotification(nType, nInfo, sText);
                m_app.StatusNotification += handler;
                lock (s_sinks) { pdwCookie = ++s_lastCookie; s_sinks.Add(pdwCookie, handler); }
            }

            public void Unadvise(int dwCookie)
            {
                Arena.IArenaEvents_StatusNotificationEventHandler handler;
                // A cookie that was never issued returns here without any error, whereas COM's
                // Unadvise reports that there is no such connection.
                lock (s_sinks) { if (!s_sinks.TryGetValue(dwCookie, out handler)) return; s_sinks.Remove(dwCookie); }
                m_app.StatusNotification -= handler;
            }

            public void GetConnectionInterface(out Guid pIID) { pIID = typeof(Sdp.IArenaEvents).GUID; }
            public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { ppCPC = m_app; }
            public void EnumConnections(out IEnumConnections ppEnum) { throw NotInStandIn(); }
        }
    }
}
