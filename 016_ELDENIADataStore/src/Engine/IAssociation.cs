namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Where a store object hangs: its parent (possibly a collection), its owner object and the
	/// document root.
	/// </summary>
	public interface IAssociation
	{
		IAssociation Owner { get; }
		IAssociation Root { get; }
		IAssociation Parent { get; }
	}
}
