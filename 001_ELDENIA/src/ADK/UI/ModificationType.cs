namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Kind of change reported by the DataAccess_ObjectModified state.
	/// </summary>
	public enum ModificationType
	{
		Update, Insert, Delete, Rename, ChangeData, RemoveData,
		Added, ObjectRemoved, ChildrenChanged, Synchronize, RefreshProperty, Active,
		NewObject, New, NEW, Save, Create, OwnData, Deleted, Inserted, Display, Edit, Explorer,
		Modify, Property, Recalculate, ReloadTreeView, SHALLOW, VrlAndPropertyGrid, Update_Descendants, SHALLOW_REMOVE,
		// The name the 3D package's scene window reads for a changed property.
		Modified = Update,
		// The name the 3D package's style classes send for a removed state (the Properties window skips it).
		Remove = RemoveData,
		// The name the 3D package sends for an added scene object (or its folder), which the explorers show.
		Add = Insert
	}
}
