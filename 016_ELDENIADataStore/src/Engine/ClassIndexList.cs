using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Per class prefix, the objects' indexes: position = class index, value = object ID; a
	/// removed index stays free (null) so the other objects keep theirs.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ClassIndexList
	{
		private Dictionary<string, List<string>> m_classes = new Dictionary<string, List<string>>();

		private List<string> GetList(string classID)
		{
			List<string> list;
			if (!m_classes.TryGetValue(classID ?? string.Empty, out list))
			{
				list = new List<string>();
				m_classes.Add(classID ?? string.Empty, list);
			}
			return list;
		}

		public int IndexOf(string classID, string id)
		{
			return GetList(classID).IndexOf(id);
		}

		/// <summary>
		/// Gives the object the first free index.
		/// </summary>
		public int Add(string classID, string id)
		{
			List<string> list = GetList(classID);
			int index = list.IndexOf(null);
			if (index < 0)
			{
				list.Add(id);
				return list.Count - 1;
			}
			list[index] = id;
			return index;
		}

		public void AddAt(string classID, string id, int classIndex)
		{
			List<string> list = GetList(classID);
			while (list.Count <= classIndex) list.Add(null);
			list[classIndex] = id;
		}

		public void RemoveAt(string classID, int classIndex)
		{
			List<string> list = GetList(classID);
			if (classIndex >= 0 && classIndex < list.Count) list[classIndex] = null;
		}
	}
}
