/*
 * Base for playback events that are read from a PbkFile and then applied to or reverted from a
 * runtime. ParseEvent reads an integer code and builds the matching subclass, whose constructor
 * reads its own fields through Parse. In ASCII files it then checks that the following label
 * equals the event's Name. Do and Undo are reached through IHistoryEvent, which forwards to the
 * subclass overrides.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary>
	/// Abstract class from which simulation events are derived.
	/// </summary>
	public abstract class SmEvent : IHistoryEvent
	{
		#region Constructor(s)

		protected SmEvent() {}
		
		/// <summary>
		/// Parse runs from this base constructor, before the subclass constructor body, so it can
		/// only rely on what the subclass's field initializers have set.
		/// </summary>
		protected SmEvent(PbkFile file, int docVersion)
		{
      Parse(file, docVersion);
		}
		#endregion Constructor(s)

		public bool InitEvent { get; internal set; }

		#region Properties

		/// <summary>
		/// Gets the "name" of the type of simulation event.
		/// </summary>
		public virtual string Name
		{
			// ASCII files must carry this runtime class name after each event, so renaming a
			// subclass or overriding Name changes which label is accepted.
			get { return this.GetType().Name; }
		}
		#endregion Properties

		#region Methods

		#region IHistoryEvent Members
		bool IHistoryEvent.Do(IRuntime rt)
		{
			return Do(rt);
		}

		bool IHistoryEvent.Undo(IRuntime rt)
		{
			return Undo(rt);
		}

		#endregion IHistoryEvent Members

		protected abstract void Parse(PbkFile file, int docVersion);
		protected abstract bool Do(IRuntime rt);
		protected abstract bool Undo(IRuntime rt);

		/// <summary>
		/// Keeps both sides of the link in step: the animation leaves its old path's list before
		/// joining the new path. A null path only detaches it.
		/// </summary>
		protected void AssignAnimationPath(Animation anim, Path path)
		{
			if (anim.Path != null)
			{
				anim.Path.Animations.Remove(anim);
			}

			anim.Path = path;

			if (path != null)
			{
				path.Animations.Add(anim);
			}
		}

		#endregion Methods
		
		#region Static Members

		public static SmEvent ParseEvent(PbkFile data)
		{
			// Parses with the newest layout, which is version 559.
			return ParseEvent(data, PBFReader.PBF_CURRENT_VERSION);
		}

		public static SmEvent ParseEvent(PbkFile data, int docVersion)
		{
			SmEvent evt = null;
			int evtCode = data.ReadInt();

			switch (evtCode)
			{
				case 0:
					evt = new TimeAdvanceEvent(data, docVersion);
					break;
				case 1:
					evt = new SetAttributeEvent(data, docVersion);
					break;
				case 2:
					evt = new StatusEvent(data, docVersion);
					break;
				case 3:
					evt = new InsertInQueueEvent(data, docVersion);
					break;
				case 4:
					evt = new RemoveFromQueueEvent(data, docVersion);
					break;
				case 5:
					evt = new InsertInStorageEvent(data, docVersion);
					break;
				case 6:
					evt = new RemoveFromStorageEvent(data, docVersion);
					break;
				case 7:
					evt = new ChgResourceStateEvent(data, docVersion);
					break;
				case 8:
					evt = new ChgResourceEntityEvent(data, docVersion);
					break;
				case 9:
					evt = new StationEvent(data, docVersion);
					break;
				case 10:
					evt = new TransferEvent(data, docVersion);
					break;
				case 12:
					evt = new PlaybackMarker(data, docVersion);
					break;
				case 20:
					evt = new DisposeEvent(data, docVersion);
					break;
				case 22:
					evt = new InitStatusEvent(data, docVersion);
					break;
				case 23:
					evt = new InitResourceEvent(data, docVersion);
					break;
				case 26:
					evt = new UserKeyhitEvent(data, docVersion);
					break;
				case 28:
					evt = new StartBlockEvent(data, docVersion);
					break;
				case 29:
					evt = new CopyPictEvent(data, docVersion);
					break;
				case 30:
					evt = new MoveResEvent(data, docVersion);
					break;
				case 31:
					evt = new StatusErrorEvent(data, docVersion);
					break;

				// Codes without a case, such as 11, give null without reading anything more and
				// skip the label check, so the reader is left just after the code.
				default:
					break;
			}

			if (data is PbkAscii && evt != null)
			{
				// A label that differs from the built event's Name means the code and the data are
				// out of step, and parsing stops with an exception.
				if (((PbkAscii)data).ReadString() != evt.Name)
				{
					throw new Exception("Error parsing event - type mismatch - " + evt.Name);
				}
			}

			return evt;
		}
		#endregion Static Members
	}
}
