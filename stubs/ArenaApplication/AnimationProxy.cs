// Part of the simulation program's stand-in: the animation proxy of a model (IAnimationProxy of part 017), its tables
// as the program hands them out: names, or rows of values (e.g. a resource {numStates, name, stateNames}).
using Sdp = ELDENIA.Arena.SimanDataProvider;

namespace ArenaApplication
{
    public class AnimationProxy : Sdp.IAnimationProxy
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
    }
}
