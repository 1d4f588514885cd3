// Part of the simulation program's stand-in: the animation proxy of a model (IAnimationProxy of part 017), its tables
// as the program hands them out: names, or rows of values (e.g. a resource {numStates, name, stateNames}). Its event
// connection point (IAnimationProxyEvents) takes sinks but calls none: the program sends the events of a run over the
// event channel.
using System;
using System.Runtime.InteropServices.ComTypes;
using Sdp = ELDENIA.Arena.SimanDataProvider;

namespace ArenaApplication
{
    public class AnimationProxy : Sdp.IAnimationProxy, IConnectionPointContainer, IConnectionPoint
    {
        private readonly BankModel m_bank;

        internal AnimationProxy(BankModel bank) { m_bank = bank; }

        public string[] PictureTable { get { return BankModel.Pictures; } }
        public string[] QueueTable { get { return BankModel.Queues; } }
        public string[] StorageTable { get { return new string[0]; } }
        public object[] ResourceTable { get { return m_bank.AnimationResourceTable(); } }
        public string[] StationTable { get { return BankModel.Stations; } }
        public string[] IntersectionTable { get { return new string[0]; } }
        public object[] NetworkLinkTable { get { return new object[0]; } }
        public object[] SegmentSetTable { get { return new object[0]; } }
        public object[] NetworkTable { get { return new object[0]; } }
        public object[] ConveyorTable { get { return new object[0]; } }
        public object[] DistanceSetTable { get { return new object[0]; } }
        public object[] TransporterTable { get { return new object[0]; } }
        public object[] StatusExprTable { get { return BankModel.AnimationStatusExprTable(); } }
        public string[] EntityTypeTable { get { return BankModel.EntityTypes; } }

        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw Application.NotInStandIn(); }

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(Sdp.IAnimationProxyEvents).GUID)
                throw new System.Runtime.InteropServices.COMException("No such connection point.", unchecked((int)0x80040200));
            ppCP = this;
        }

        void IConnectionPoint.Advise(object pUnkSink, out int pdwCookie) { pdwCookie = 1; }
        void IConnectionPoint.Unadvise(int dwCookie) { }
        void IConnectionPoint.GetConnectionInterface(out Guid pIID) { pIID = typeof(Sdp.IAnimationProxyEvents).GUID; }
        void IConnectionPoint.GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { ppCPC = this; }
        void IConnectionPoint.EnumConnections(out IEnumConnections ppEnum) { throw Application.NotInStandIn(); }
    }
}
