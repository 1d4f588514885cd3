using System.Collections.Generic;
using ELDENIA.Arena.Timer;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Represents an event of type Convey
    /// </summary>
    public class ConveyEvent : EntityEvent
    {

        /// <summary>
        /// Type code identifying this event in the PBK stream.
        /// </summary>
        public const int Type = 14;

        private int _BegStation;
        private int _EndStation;
        private int _Conveyor;
        private double _Velocity;
        private int _Accum;
        private int _Distance;
        private int _Link;
        private int _Moving;

        private bool _oldMoving;
        private bool _oldDisplayable;

        private IAnimationContainer _oldEntityContainer;
        private MoveInfo _oldMoveInfo;

        /// <summary>
        /// Create a new object from <see cref="ConveyEvent"/>
        /// class from the info provided
        /// </summary>
        /// <param name="file">File from where the event will be read</param>
        /// <param name="docVersion">Version from the PBK file</param>
        public ConveyEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Create a new object from <see cref="ConveyEvent"/>
        /// class from the info provided
        /// </summary>
        public ConveyEvent(int entity, int begStation, int endStation, int cnv, double velocity, int accum, int distance, int link, int moving)
            : base(entity)
        {
            _BegStation = begStation;
            _EndStation = endStation;
            _Conveyor = cnv;
            _Velocity = velocity;
            _Accum = accum;
            _Distance = distance;
            _Link = link;
            _Moving = moving;
        }

        /// <summary>
        /// ID from the Station 1 related
        /// </summary>
        public int BegStation
        {
            get { return _BegStation; }
        }

        /// <summary>
        /// ID from the Station 2 related
        /// </summary>
        public int EndStation
        {
            get { return _EndStation; }
        }

        /// <summary>
        /// Conveyor related
        /// </summary>
        public int Conveyor
        {
            get { return _Conveyor; }
        }

        /// <summary>
        /// Velocity related
        /// </summary>
        public double Velocity
        {
            get { return _Velocity; }
        }

        /// <summary>
        /// ID from the Accumulation related
        /// </summary>
        public int Accum
        {
            get { return _Accum; }
        }

        /// <summary>
        /// Distance related
        /// </summary>
        public int Distance
        {
            get { return _Distance; }
        }

        /// <summary>
        /// Link related
        /// </summary>
        public int Link
        {
            get { return _Link; }
        }

        /// <summary>
        /// Is moving?
        /// </summary> 
        public int Moving
        {
            get { return _Moving; }
        }

        /// <summary>
        /// Name of the event
        /// </summary>
        public override string Name
        {
            get { return "Convey"; }
        }

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);

            _BegStation = file.ReadInt();
            _EndStation = file.ReadInt();
            _Conveyor = file.ReadInt();
            _Velocity = file.ReadDouble();
            _Accum = file.ReadInt();
            // Distance and Link are not in the file, so parsed events always carry 0 for both.
            _Distance = 0;
            _Link = 0;
            _Moving = file.ReadInt();
        }

        /// <summary>
        /// Search for every links involved with a specific 2 stations inside of a conveyor
        /// </summary>
        /// <param name="conv">Conveyor object from where we gonna read</param>
        /// <param name="begin">Start Station</param>
        /// <param name="end">Finish Station</param>
        /// <returns>List of links over the Conveyor related</returns>
        protected List<SegmentLink> SearchLink(Conveyor conv, Station begin, Station end)
        {
            List<SegmentLink> links = new List<SegmentLink>();
            // Links are visited in the dictionary's enumeration order. Collection starts at the
            // first link whose BeginStation is begin and stops after the first link whose
            // EndStation is end. If end is met before begin, or begin is never met, the list is
            // empty. If end never follows begin, every remaining link is taken.
            bool add = false;

            //Busca todos os links na seqüência da entidade na estação
            foreach (KeyValuePair<int, SegmentLink> item in conv.Segment.Links)
            {
                if (item.Value.BeginStation == begin)
                {
                    add = true;
                }

                if (add)
                {
                    links.Add(item.Value);
                }

                // Quebra quando encontrar o link na estação final
                if (item.Value.EndStation == end)
                {
                    // The break comes after the Add, so the link ending at the end station is
                    // included.
                    break;
                }
            }

            return links;
        }

        protected override bool Do(IRuntime rt)
        {
            // Conveyor, entity and stations are looked up with the indexer, so an unknown ID
            // throws instead of returning false.
            Conveyor conv = rt.State.Conveyors[Conveyor];

            if (!conv.Filtered)
            {
                Entity ent = rt.State.Entities[Entity];
                Station beg = rt.State.Stations[BegStation];
                Station end = rt.State.Stations[EndStation];

                List<SegmentLink> links = SearchLink(conv, beg, end);

                // With no matching links the event changes nothing and still returns true.
                if (links.Count > 0)
                {
                    //Guarda o Estado Original do Moving para trabalhar movimentação
                    _oldMoving = links[0].Moving;

                    //Faz um SUM das Distancias
                    int segmentSum = 0;

                    //Altera o Moving de todos os links, inicia Distancia e Soma as Distâncias
                    foreach (SegmentLink item in links)
                    {
                        // Any nonzero Moving counts as moving. Only the first link's previous flag
                        // is kept, so Undo sets every link in the range to that single value.
                        item.Moving = (Moving == 0) ? false : true;
                        segmentSum += item.Length;
                    }

                    // The entity moves to the last link in the range, the one ending at the end
                    // station. Its current container is cast to SegmentLink, so the entity must
                    // already be on a conveyor link.
                    SegmentLink last = links[links.Count - 1];

                    //Pega a referência do container atual da entidade
                    IAnimationContainer oldEntityContainer = ent.LastContainer;

                    //Remove a entidade do SegmentLink atual
                    ((SegmentLink)oldEntityContainer).Remove(ent);

                    //Add no segment referenciado na Estação Final (End)
                    last.Add(ent);

                    _oldDisplayable = ent.Displayable;
                    ent.Displayable = true;

                    // Old move info is saved before the new motion is set. Duration is the summed
                    // link length over the velocity: 120 at velocity 4 gives 30.0. With velocity 0
                    // the length itself, 120, is used so there is no division by zero.
                    _oldMoveInfo = ent.CloneMoveInfo();

                    // Faz o Movimento no último SegmentLink
                    ent.SetMoveInfo((Velocity != 0) ? segmentSum / Velocity : segmentSum, 1, Velocity);

                    rt.State.SyncTimes.Add(ent.Duration);

                    _oldEntityContainer = oldEntityContainer;

                    //Add no LinkOrigin o final da estação do segmento
                    ent.AddContainer(last, -1);
                }

            }

            return true;
        }

        protected override bool Undo(IRuntime rt)
        {
            Entity entity = rt.State.Entities[Entity];
            Station beg = rt.State.Stations[BegStation];
            Station end = rt.State.Stations[EndStation];

            Conveyor cv = rt.State.Conveyors[Conveyor];

            List<SegmentLink> links = SearchLink(cv, beg, end);

            if (!cv.Filtered && links.Count > 0)
            {
                entity.AddContainer(_oldEntityContainer, -1);
                entity.SetMoveInfo(_oldMoveInfo);
                entity.Displayable = _oldDisplayable;

                SegmentLink last = links[links.Count - 1];
                // The entity leaves the last link before the links' Moving flags are restored.
                last.Remove(entity);

                //Restaura o Moving de todos os links
                foreach (SegmentLink item in links)
                {
                    item.Moving = _oldMoving;
                }
            }

            return true;
        }
    }
}
