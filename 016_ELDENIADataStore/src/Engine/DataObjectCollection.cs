using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Collection that owns its data objects: adds, inserts and removes them, finds them by
	/// position or ID, and is the scope of their owner-unique properties.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class DataObjectCollection : MemberCollection, IUniqueness, IOwnerMemberCollection
	{
		public int Count { get { return m_list.Count; } }

		public object this[int index] { get { return m_list[index]; } }

		public object this[string id]
		{
			get
			{
				int index = ContainsDataObject(id);
				return (index < 0) ? null : m_list[index];
			}
		}

		/// <summary>
		/// The first member the predicate accepts, or null.
		/// </summary>
		public DataObject Find(Predicate<DataObject> match)
		{
			foreach (object item in m_list)
				if (match((DataObject)item)) return (DataObject)item;
			return null;
		}

		protected int AddObject(object obj)
		{
			return m_list.Add(obj);
		}

		protected void InsertObject(int index, object obj)
		{
			m_list.Insert(index, obj);
		}

		public bool Contains(object obj)
		{
			return m_list.Contains(obj);
		}

		public int IndexOf(object obj)
		{
			return m_list.IndexOf(obj);
		}

		/// <summary>
		/// Removes a member: its hierarchy first (a cardinality check may refuse it there, with the
		/// member untouched), then the member is disposed and leaves the list.
		/// </summary>
		public void Clear() { foreach (DataObject m in new System.Collections.ArrayList(m_list)) Remove(m); }
		public bool ContainsID(string id) { foreach (object m in m_list) if (m is IMember && ((IMember)m).ID == id) return true; return false; }
		public void Remove(DataObject member)
		{
			if (!m_list.Contains(member)) return;
			((IRemovable)member).RemoveObjectHierarchy(member);
			member.Dispose();
			m_list.Remove(member);
		}

		#region IUniqueness
		/// <summary>
		/// The value is unique when no other member of the target's type holds an equal one.
		/// </summary>
		public bool IsObjectPropertyUnique(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			foreach (object item in m_list)
			{
				ISerializableObject member = item as ISerializableObject;
				if (member == null || item == target || RootSerializer.IsCloneOf(item, target) || !typeProperties.Type.IsInstanceOfType(item))
					continue;
				if (propertyIndex < member.Properties.Length && comparer.Compare(member.Properties[propertyIndex], value) == 0)
					return false;
			}
			return true;
		}

		public object GenerateUniqueValue(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			return RootSerializer.GenerateUniqueValue(this, target, typeProperties, propertyIndex, value, comparer);
		}
		#endregion
	}
}
