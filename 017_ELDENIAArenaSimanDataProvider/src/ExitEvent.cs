/*
 * Replays an entity leaving a conveyor: unless the conveyor is filtered, Do detaches the entity
 * from its last container and Undo re-attaches it there, so Undo needs Do to have run first on
 * this instance.
 */
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary> should be an exitconveyor block only.</summary>
	public class ExitEvent : EntityEvent
	{

		/// <summary>
		/// Hides the base Type with this event's own code.
		/// </summary>
		public new const int Type = 15;
		private int _Conveyor;
		private int _Moving;
		private IAnimationContainer _oldEntityContainer;

		public ExitEvent(PbkFile file, int docVersion) : base(file, docVersion)
		{
		}

		public ExitEvent(int entity, int cnv, int moving) : base(entity)
		{

			_Conveyor = cnv;
			_Moving = moving;
		}

		public int Conveyor
		{
			get
			{
				return _Conveyor;
			}
		}

		public int Moving
		{
			get
			{
				return _Moving;
			}
		}

		public override string Name
		{
			get
			{
				return "ExitConveyor";
			}
		}

		protected override void Parse(PbkFile file, int docVersion)
		{
			base.Parse(file, docVersion);
			// Read after the base fields, conveyor index then moving value; this order must match
			// the stream.
			_Conveyor = file.ReadInt();
			_Moving = file.ReadInt();
		}

		protected override bool Do(IRuntime rt)
		{
			Conveyor cnv = rt.State.Conveyors[Conveyor];
			if (cnv.Filtered == false)
			{
				Entity ent = rt.State.Entities[Entity];
				IAnimationContainer container = ent.LastContainer;

				// Any container that is not a HoldingArea is cast to SegmentLink.
				if (container is HoldingArea)
				{
					((HoldingArea)container).Remove(ent);
				}
				else
				{
					((SegmentLink)container).Remove(ent);
				}

				// Kept before detaching so Undo can restore it.
				_oldEntityContainer = container;
				ent.RemoveContainer(container);
			}

			return true;

		}

		protected override bool Undo(IRuntime rt)
		{
			Entity ent = rt.State.Entities[this.Entity];
			Conveyor cnv = rt.State.Conveyors[Conveyor];

			if (cnv.Filtered == false)
			{
				// AddContainer also puts the entity back into the holding area or segment link.
				ent.AddContainer(_oldEntityContainer, -1);
			}

			return true;
		}
	}
}
