/*
 * Playback events that move a resource between stations. ResourceEvent holds the resource index,
 * read as the first int of the event record, and MoveResEvent reads the entity and the old and new
 * station indices after it. Do takes the resource out of the old station's Parking and adds it to
 * the new one, and Undo does the opposite. Both look the resource up in rt.State and leave
 * filtered resources where they are.
 */
using System;
using System.Collections.Generic;
using ELDENIA.Arena.SimanDataProvider;
using System.Windows.Forms;



namespace ELDENIA.Arena.SimanDataProvider
{
    public abstract class ResourceEvent : SmEvent
    {
        int _Resource;



        protected ResourceEvent(PbkFile file, int docVersion) :
            base(file, docVersion) { }


        protected ResourceEvent(int resource)
        {
            _Resource = resource;
        }


      
        public int Resource
        {
            get { return _Resource; }
        }

      
        /// <summary>
        /// The resource index is the first int of the record, so subclasses call this before
        /// reading their own fields.
        /// </summary>
        protected override void Parse(PbkFile file, int docVersion)
        {
            _Resource = file.ReadInt();

        }


    }

    public class MoveResEvent : ResourceEvent
    {
        public const int Type = 30;
        int _Entity;
        int _OldPosition;
        int _NewPosition;

       
        public MoveResEvent(PbkFile file, int docVersion) :
            base(file, docVersion) { }

        public MoveResEvent(int resource, int entity, int oldPos, int newPos) : base(resource)
        {
            _Entity = entity;
            _OldPosition = oldPos;
            _NewPosition = newPos;
        }


        public int Entity
        {
            get { return _Entity; }
        }
        public int OldPosition
        {
            get { return _OldPosition; }
        }
        public int NewPosition
        {
            get { return _NewPosition; }
        }


        protected override void Parse(PbkFile file, int docVersion)
        {
            // The read order is resource, entity, old station, new station. Changing it would put
            // values in the wrong fields.
            base.Parse(file,docVersion);
            _Entity = file.ReadInt();
            _OldPosition = file.ReadInt();
            _NewPosition = file.ReadInt();
        }


        protected override bool Do(IRuntime rt)
        {
            Resource e = rt.State.Resources[Resource];

            // A filtered resource is not moved, but the event still reports success.
            if (!e.Filtered)
            {
                // get the target entity and stations
                Entity a = rt.State.Entities[this.Entity];
                Station p0 = rt.State.Stations[OldPosition];
                Station p1 = rt.State.Stations[NewPosition];

                // remove from old station
                p0.Parking.Remove(e);
                // add to the new station
                p1.Parking.Add(e);
            }
            return true;
        }


        /// <summary>
        /// Reverses Do: the resource goes from the new station's Parking back to the old one's.
        /// </summary>
        protected override bool Undo(IRuntime rt)
        {
            // get the target entity and stations
            Resource e = rt.State.Resources[Resource];
            // Uses the same filter check as Do, so a move that Do skipped is not undone.
            if (e.Filtered)
                return true;
            Entity a = rt.State.Entities[this.Entity];
            Station p0 = rt.State.Stations[OldPosition];
            Station p1 = rt.State.Stations[NewPosition];

            // remove from new station
            p1.Parking.Remove(e);
            // add to the old one
            p0.Parking.Add(e);
            return true;
        }
    }
}
