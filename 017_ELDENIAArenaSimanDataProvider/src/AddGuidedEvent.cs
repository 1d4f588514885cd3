/*
 * Replays a recorded event that puts an entity inside one unit of a transporter and may change
 * whether the entity is displayed, then reverses that on undo. Parse fills the transporter, unit
 * and display numbers from the playback file after the base entity fields. Do applies them to the
 * runtime state and records what it changed in two fields, and Undo reads those fields, so Undo
 * depends on the most recent Do.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class AddGuidedEvent : EntityEvent
    {
        #region Class constants

        public const int Type = 18;

        #endregion

        #region Instance Fields

        private Int32 _Transporter;
        private Int32 _Unit;
        private Int32 _Display;

        #endregion

        #region Constructors

        public AddGuidedEvent(PbkFile file, Int32 docVersion): base (file, docVersion)
        { }

        public AddGuidedEvent(Int32 entity, Int32 transporter, Int32 unit, Int32 display) : base(entity)
        {
            _Transporter = transporter;
            _Unit = unit;
            _Display = display;
        }

        #endregion

        #region Properties

        public Int32 Transporter
        { get { return _Transporter; } }

        public Int32 Unit
        { get { return _Unit; } }

        public Int32 Display
        { get { return _Display; } }

        public override string Name { get { return "AddGuidedTrs"; } }

        #endregion

        /// <summary>
        /// Reads three integers after the base fields, in the order transporter, unit, display, and
        /// this order has to match the file layout.
        /// </summary>
        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);
            _Transporter = file.ReadInt();
            _Unit = file.ReadInt();
            _Display = file.ReadInt();
        }

        private Boolean _oldDisplayable;
        private Boolean _containerAdded;

        /// <summary>
        /// Returns false only when the transporter number is unknown, while a filtered transporter
        /// counts as handled but changes nothing.
        /// </summary>
        protected override bool Do(IRuntime rt)
        {
            // Cleared first so that Undo removes a container only when this run actually added
            // one.
            _containerAdded = false;
            if (rt.State.Transporters.ContainsKey(Transporter))
            {
                Transporter trs = rt.State.Transporters[Transporter];
                if (trs.Filtered) return true;
                TransporterUnit unit = trs.Units[Unit];
				Entity entity = rt.State.Entities[Entity];
                if (entity != null)
                {
                    _oldDisplayable = entity.Displayable;
                    // A Display of 1 makes the entity displayable, and any other value, such as 0
                    // or 2, hides it.
                    entity.Displayable = (Display == 1);
                    entity.AddContainer(unit, -1);
                    _containerAdded = true;
                }
					
                return true;
            }

            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
			Entity entity = rt.State.Entities[Entity];
            
            if (entity != null && _containerAdded)
            {
                entity.RemoveContainer(entity.LastContainer);
            }
            
            if (rt.State.Transporters.ContainsKey(Transporter))
            {
                Transporter trs = rt.State.Transporters[Transporter];
                TransporterUnit unit = trs.Units[Unit];
                // Visibility is restored only while the transporter is still known and Do changed it.
                if (entity != null && _containerAdded) entity.Displayable = _oldDisplayable;
            }
            return true;
        }
    }
}
