namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Kind of change reported by the DataAccess_ObjectModified state.
	/// </summary>
	public enum ModificationType
	{
		Update, Insert, Delete, Rename, ChangeData, RemoveData,
		RefreshProperty, Active, Deleted, SHALLOW, Update_Descendants,
		// The name the 3D package's scene window reads for a changed property.
		Modified = Update,
		// The name the 3D package's style classes send for a removed state (the Properties window skips it).
		Remove = RemoveData,
		// The names the 3D package sends for an added object (or the folder it was added to): a scene object, a saved
		// view, a route, a style class, a state; the explorers show it.
		Add = Insert, Added = Insert, NewObject = Insert, New = Insert, NEW = Insert, Save = Insert, Create = Insert,
		Inserted = Insert,
		// The names it sends for a removed storage or route.
		ObjectRemoved = Delete, SHALLOW_REMOVE = Delete,
		// The names it sends for a changed object: the folder of a removed object, a property changed in the
		// Properties window (the name of a station (and of its routes), queue, storage or seize area, a resource's seize
		// area or lock, a transporter's ride point, a style class, a view layout).
		ChildrenChanged = Update, Synchronize = Update, Explorer = Update, Edit = Update, Modify = Update, Property = Update,
		OwnData = Update, VrlAndPropertyGrid = Update, ReloadTreeView = Update, Display = Update, Recalculate = Update
	}
}
