/*
 * Abstract scene node for places that Route, Connector, Segment and NetworkLink objects point to
 * through FromLocation and ToLocation, and that may own one ParkingArea. Its color and parking
 * area live in property slots 9 and 10. Before deletion, CheckForReferences scans the global
 * object list for those four kinds and reports the IDs that still point at this instance.
 * RemoveObjectHierarchy runs the base removal and then nulls those pointers. ToArray exposes the
 * parking area's scene elements.
 */
namespace ELDENIA.Arena3D.Design
{
	using System;
	using System.Collections;
	using System.Drawing;
	using ELDENIA.DataStore.Engine;
	using ELDENIA.DataStore.Xml;

	public abstract class Location : SimSceneNode
	{
		private static TypePropertiesArray m_TypeProperties;
		/// <summary>
		/// Built lazily on first read and with a null prefix, unlike the concrete subclasses, which
		/// build theirs eagerly under their own prefix.
		/// </summary>
		public static TypePropertiesArray TypePropertiesInfo{	get{if(m_TypeProperties == null){m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Location), null);}return m_TypeProperties;}}
		public override string SubClass{get{return "Location";}}
		/// <summary>
		/// The unchecked cast is needed because the hex literal exceeds int.MaxValue, so the
		/// default is stored as a negative int.
		/// </summary>
		[DataProperty(9), DefaultValue(unchecked((int)0xFFBCBCBC))]
		public int Color{	get{return (int)Properties[9]; }set{SetProperty(9, value);}}
		/// <summary>
		/// Slot 10 holds at most one ParkingArea. It has no setter, so it changes only through the
		/// Set, Paste and Remove methods below, which all address index 10.
		/// </summary>
		[ObjectProperty(10, Validate = false), AltType(typeof(ELDENIA.Arena3D.Design.ParkingArea)), SingleOwnerProperty]
		public ELDENIA.Arena3D.Design.ParkingArea ParkingArea{get{return (ELDENIA.Arena3D.Design.ParkingArea)Properties[10]; }}

		/// <summary>
		/// Replaces any current parking area by removing the old one first, so the single-owner
		/// slot never holds two. It then creates a new ParkingArea from this node's owned-object
		/// init structure and stores it in slot 10.
		/// </summary>
		public ELDENIA.Arena3D.Design.ParkingArea SetParkingArea()
		{
			if(ParkingArea != null){RemoveParkingArea();}

			ParkingArea obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(ParkingArea)) as ParkingArea;
			SetProperty(10, obj); return obj;
		}
		/// <summary>
		/// Renders an object from a transfer string in the context of this node. The as-cast gives
		/// null if the result is not a ParkingArea.
		/// </summary>
		public ELDENIA.Arena3D.Design.ParkingArea RenderParkingAreaXferString(string data, RenderType type)
		{			return StreamableObject.RenderXferString(data, type, this, typeof(ELDENIA.Arena3D.Design.ParkingArea)) as ELDENIA.Arena3D.Design.ParkingArea;  }

		/// <summary>
		/// Copies a rendered parking area into this node; source and target slot are both 10.
		/// </summary>
		public void PasteParkingArea(ELDENIA.Arena3D.Design.ParkingArea root, RenderType type)
		{			StreamableObject.PasteRenderedObject(this, 10, root, 10, type);		}

		/// <summary>
		/// This overload passes keepIds as false; the overload below lets the caller choose.
		/// </summary>
		public ELDENIA.Arena3D.Design.ParkingArea SetParkingAreaFromXmlTemplate(string data)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.ParkingArea>(data, this, 10, false);		}
		public ELDENIA.Arena3D.Design.ParkingArea SetParkingAreaFromXmlTemplate(string data, bool keepIds)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.ParkingArea>(data, this, 10, keepIds);		}

		/// <summary>
		/// Does nothing when slot 10 is empty; otherwise it asks the child to remove itself.
		/// </summary>
		public void RemoveParkingArea(){if(ParkingArea != null){ParkingArea.Remove();}}

		/// <summary>
		/// Collects the IDs of objects whose From or To location is this exact instance, starting
		/// with whatever the base class reports. With returnOnFirst, it returns as soon as the list
		/// is non-empty. Example: if a Route's FromLocation and a Segment's ToLocation both point
		/// here and the base finds nothing, false yields [routeId, segmentId] and true yields only
		/// [routeId].
		/// </summary>
		protected override string[] CheckForReferences(bool returnOnFirst)
		{
			ArrayList list;
			// The base findings go first, so inherited references lead the result.
			list = new ArrayList(base.CheckForReferences(returnOnFirst));
			// The nested if makes this early return happen only when the base already found
			// something and the caller wants just the first hit.
			if(list.Count > 0)
				if(returnOnFirst)
					return (string[])list.ToArray(typeof(string));
			#region Reference Checks...
			//Route - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Route.IdPrefix)))
			{
				// The cast assumes every value in the table for the Route prefix is a Route; any
				// other value throws here.
				ELDENIA.Arena3D.Design.Route _Route = (ELDENIA.Arena3D.Design.Route)list1item.Value;
				// Comparing as object tests reference identity, which bypasses any overloaded ==
				// on the types; an equal but distinct object does not count.
				if(_Route.FromLocation != null && (object)_Route.FromLocation == (object)this)
				{
					list.Add(_Route.ID);
					// Returns at once with everything gathered so far.
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//Connector - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Connector.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Connector _Connector = (ELDENIA.Arena3D.Design.Connector)list1item.Value;
				if(_Connector.FromLocation != null && (object)_Connector.FromLocation == (object)this)
				{
					list.Add(_Connector.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//Segment - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Segment.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Segment _Segment = (ELDENIA.Arena3D.Design.Segment)list1item.Value;
				if(_Segment.FromLocation != null && (object)_Segment.FromLocation == (object)this)
				{
					list.Add(_Segment.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//NetworkLink - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.NetworkLink.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.NetworkLink _NetworkLink = (ELDENIA.Arena3D.Design.NetworkLink)list1item.Value;
				if(_NetworkLink.FromLocation != null && (object)_NetworkLink.FromLocation == (object)this)
				{
					list.Add(_NetworkLink.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//Route - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Route.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Route _Route = (ELDENIA.Arena3D.Design.Route)list1item.Value;
				if(_Route.ToLocation != null && (object)_Route.ToLocation == (object)this)
				{
					// From and To are scanned in separate passes, so a Route whose FromLocation
					// and ToLocation both point here is listed twice.
					list.Add(_Route.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//Connector - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Connector.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Connector _Connector = (ELDENIA.Arena3D.Design.Connector)list1item.Value;
				if(_Connector.ToLocation != null && (object)_Connector.ToLocation == (object)this)
				{
					list.Add(_Connector.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//Segment - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Segment.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Segment _Segment = (ELDENIA.Arena3D.Design.Segment)list1item.Value;
				if(_Segment.ToLocation != null && (object)_Segment.ToLocation == (object)this)
				{
					list.Add(_Segment.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			//NetworkLink - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.NetworkLink.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.NetworkLink _NetworkLink = (ELDENIA.Arena3D.Design.NetworkLink)list1item.Value;
				if(_NetworkLink.ToLocation != null && (object)_NetworkLink.ToLocation == (object)this)
				{
					list.Add(_NetworkLink.ID);
					if(returnOnFirst) { return (string[])list.ToArray(typeof(string)); }
				}
			}
			#endregion
			// Reached only without an early exit. The result is an empty array when nothing
			// references this node.
			return (string[])list.ToArray(typeof(string));
		}
		protected override void CheckRemoveCardinalityRestrictions(DataObject deleteTarget)
		{
			// Only delegates; Location adds no cardinality rule of its own.
			base.CheckRemoveCardinalityRestrictions(deleteTarget);
		}
		protected override void RemoveObjectHierarchy(DataObject deleteTarget)
		{
			// The base removal runs first. The loops then null every From and To pointer that
			// still refers to this instance, in the same four kinds and order as
			// CheckForReferences.
			base.RemoveObjectHierarchy(deleteTarget);
			#region Reference Removals...
			//Route - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Route.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Route _Route = (ELDENIA.Arena3D.Design.Route)list1item.Value;
				if(_Route.FromLocation != null && (object)_Route.FromLocation == (object)this)
				{
					// Only the matching end is cleared; a Route's other end keeps its own
					// location.
					_Route.FromLocation = null;
				}
			}
			//Connector - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Connector.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Connector _Connector = (ELDENIA.Arena3D.Design.Connector)list1item.Value;
				if(_Connector.FromLocation != null && (object)_Connector.FromLocation == (object)this)
				{
					_Connector.FromLocation = null;
				}
			}
			//Segment - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Segment.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Segment _Segment = (ELDENIA.Arena3D.Design.Segment)list1item.Value;
				if(_Segment.FromLocation != null && (object)_Segment.FromLocation == (object)this)
				{
					_Segment.FromLocation = null;
				}
			}
			//NetworkLink - FromLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.NetworkLink.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.NetworkLink _NetworkLink = (ELDENIA.Arena3D.Design.NetworkLink)list1item.Value;
				if(_NetworkLink.FromLocation != null && (object)_NetworkLink.FromLocation == (object)this)
				{
					_NetworkLink.FromLocation = null;
				}
			}
			//Route - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Route.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Route _Route = (ELDENIA.Arena3D.Design.Route)list1item.Value;
				if(_Route.ToLocation != null && (object)_Route.ToLocation == (object)this)
				{
					// A route that pointed here at both ends was cleared at its From end in the
					// first pass and is cleared at its To end here.
					_Route.ToLocation = null;
				}
			}
			//Connector - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Connector.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Connector _Connector = (ELDENIA.Arena3D.Design.Connector)list1item.Value;
				if(_Connector.ToLocation != null && (object)_Connector.ToLocation == (object)this)
				{
					_Connector.ToLocation = null;
				}
			}
			//Segment - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.Segment.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.Segment _Segment = (ELDENIA.Arena3D.Design.Segment)list1item.Value;
				if(_Segment.ToLocation != null && (object)_Segment.ToLocation == (object)this)
				{
					_Segment.ToLocation = null;
				}
			}
			//NetworkLink - ToLocation...
			foreach(DictionaryEntry list1item in RootSerializer.GOL.GetDataObjectHashtable((ELDENIA.Arena3D.Design.NetworkLink.IdPrefix)))
			{
				ELDENIA.Arena3D.Design.NetworkLink _NetworkLink = (ELDENIA.Arena3D.Design.NetworkLink)list1item.Value;
				if(_NetworkLink.ToLocation != null && (object)_NetworkLink.ToLocation == (object)this)
				{
					_NetworkLink.ToLocation = null;
				}
			}
			#endregion
		}
		/// <summary>
		/// Delegates to the parking area. It returns null rather than an empty array when none is
		/// set, so callers must check for null.
		/// </summary>
		public override ISceneElement[] ToArray()
		{
			if(ParkingArea != null) 
				return ParkingArea.ToArray();
			return null;
		}
	}
}
