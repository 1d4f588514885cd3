/*
 * At construction, reads the allowed item types from the ArrayItemTypeAttribute entries on the
 * runtime type and sorts them with TypeComparer, so GetItemType can binary-search them by element
 * name.
 */
using System;

namespace ELDENIA.DataStore.Engine
{
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class TypedCollection : StreamableCollection
	{
		protected TypedCollection()
		{
			// This runs from the base constructor, so an ItemTypes override executes before the
			// subclass constructor body.
			InitializeItemTypes();
		}

		protected abstract Type[] ItemTypes { get; set; }

		protected virtual void InitializeItemTypes()
		{
			// A subclass that already supplies ItemTypes keeps its own list.
			if (ItemTypes == null)
			{
				object[] attrArray = Attribute.GetCustomAttributes(GetType(), typeof(ArrayItemTypeAttribute));
				ArrayItemTypeAttribute[] attrArrayTyped = attrArray as ArrayItemTypeAttribute[];
				if (attrArrayTyped != null)
				{
					if (attrArrayTyped.Length > 0)
					{
						ItemTypes = new Type[attrArrayTyped.Length];

						for (int i = 0; i < attrArrayTyped.Length; i++)
						{
							ItemTypes[i] = attrArrayTyped[i].ItemType;
						}
					}
					else ItemTypes = new Type[0];
				}
				// The sort is required, because BinarySearch in GetItemType uses the same comparer
				// to match a name string against the types.
				Array.Sort(ItemTypes, TypeComparer.Default);
			}
		}

		protected Type GetItemType(string name)
		{
			int index = Array.BinarySearch(ItemTypes, name, TypeComparer.Default);

			// A negative result means no match. The caller then gets null, and MemberCollection
			// skips that element.
			if (index > -1)
			{
				return ItemTypes[index];
			}

			return null;
		}
	}
}
