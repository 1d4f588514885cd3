namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Where a property value must be unique: among the members of the owning collection (Owner),
	/// among all objects of the class in the document (Class), or among the externally known
	/// objects (External). The other names are the model's words for these three.
	/// </summary>
	public enum Scope
	{
		None = 0,
		Owner = 1,
		Class = 2,
		External = 3,

		Parent = Owner,
		ParentCollection = Owner,
		LowerParent = Owner,
		Local = Owner,
		SUBNET = Owner,
		Graph = Owner,
		Objects = Owner,
		Model = Class,
		Module = Class,
		Global = Class,
	}
}
