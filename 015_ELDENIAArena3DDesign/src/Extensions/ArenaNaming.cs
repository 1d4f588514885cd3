/*
 * Case-insensitive lookups that return the first collection entry whose Name matches the given
 * string.
 */
namespace ELDENIA.Arena3D.Design.Extensions
{
	using ELDENIA.DataStore.Engine;

	public static class ArenaNaming
	{
		public  static T GetByArenaName<T>(this DataObjectCollection list, string name)
			where T : DataObject
		{
			return (T)list.Find(delegate(DataObject obj)
			{
				// The cast runs on each visited entry, so an entry that is not a T throws instead
				// of being skipped.
				T item = (T)obj;
				return string.Compare(item.Name, name, true) == 0;
			});
		}

		public static DataObject GetByArenaName(this DataObjectCollection list, string name)
		{
			return list.GetByArenaName<DataObject>(name);
		}
	}
}
