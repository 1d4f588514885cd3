/*
 * Keeps a collection paired with a working copy of itself. CreateClone builds a new instance of
 * the same runtime type, links the two through Clone and Original, and fills the copy with clones
 * of each item that can clone itself. Edits go to the clone. Commit then calls Update, which
 * copies the clone's item set and order back into Original (creating it if absent), and Discard,
 * which clears the links and disposes the clone. The CloneIgnore flag, taken from a
 * CloneIgnoreRecursiveAttribute unless set explicitly, makes every step skip the items.
 */
using System;
using System.Xml.Serialization;

namespace ELDENIA.DataStore.Engine
{
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class CloneableCollection : SerializableCollection, ICloneable
	{
		private bool m_isClone;
		private string m_cloneRootID;

		protected CloneableCollection()
		{
		}

		#region CloneIgnore
		private bool m_cloneIgnore;
		private bool m_cloneIgnoreInit = true;

		protected virtual void InitializeCloneIgnore()
		{
			// The attribute is read at most once. After SetCloneIgnore has run, the explicit value
			// wins and the attribute is never consulted.
			if (m_cloneIgnoreInit)
			{
				m_cloneIgnoreInit = false;
				CloneIgnoreRecursiveAttribute cloneIgnoreAttrI = (CloneIgnoreRecursiveAttribute)Attribute.GetCustomAttribute(GetType(), typeof(CloneIgnoreRecursiveAttribute));
				if (cloneIgnoreAttrI != null) m_cloneIgnore = cloneIgnoreAttrI.CloneIgnore;
			}
		}

		public bool CloneIgnore
		{
			get
			{
				InitializeCloneIgnore();
				return m_cloneIgnore;
			}
			set
			{
				// Clone is tested rather than HasClone, so an original still pointing at a
				// disposed clone also refuses the change until ResetProperties clears the link.
				if (IsClone || Clone != null) throw new Exception("CloneIgnore cannot be set when object is being cloned.");
				SetCloneIgnore(value);
			}
		}

		protected void SetCloneIgnore(bool cloneIgnore)
		{
			m_cloneIgnore = cloneIgnore;
			m_cloneIgnoreInit = false;
		}
		#endregion

		public bool IsClone
		{
			get { return m_isClone; }
		}

		protected void SetIsClone(bool isClone)
		{
			m_isClone = isClone;
		}

		public bool HasClone
		{
			// Unlike Clone, a clone that has been disposed counts as no clone here.
			get { return m_Clone != null && !m_Clone.IsDisposed; }
		}

		public string CloneRootID
		{
			get { return m_cloneRootID; }
		}

		protected void SetCloneRootID(string id)
		{
			m_cloneRootID = id;
		}

		#region Original
		private CloneableCollection m_Original = null;

		[XmlIgnore]
		public CloneableCollection Original
		{
			get { return m_Original; }
		}

		ICloneable ICloneable.Original
		{
			get { return Original; }
		}

		protected void SetOriginal(CloneableCollection col)
		{
			m_Original = col;
		}
		#endregion

		#region Clone
		private CloneableCollection m_Clone = null;

		[XmlIgnore]
		public CloneableCollection Clone
		{
			get { return m_Clone; }
		}

		ICloneable ICloneable.Clone
		{
			get { return Clone; }
		}

		protected void SetClone(CloneableCollection col)
		{
			m_Clone = col;
		}
		#endregion

		protected override void List_Added(object sender, ColEventArgs<object> e)
		{
			// Adds and removes made inside a clone skip the base handler, so editing a working
			// copy does not flag the root serializer as dirty.
			if (!IsClone) base.List_Added(sender, e);
		}

		protected override void List_Removed(object sender, ColEventArgs<object> e)
		{
			if (!IsClone) base.List_Removed(sender, e);
		}

		protected override void Initialize(ELDENIA.DataStore.Engine.InitStructure init)
		{
			base.Initialize(init);

			if (init is InitStructureEx)
			{
				InitStructureEx initEx = (InitStructureEx)init;
				SetIsClone(initEx.IsClone);
				SetCloneRootID(initEx.CloneRootID);
				SetOriginal((CloneableCollection)initEx.Original);
			}
		}

		protected override InitStructure CreateOwnedObjectInitStructure()
		{
			// Owned objects inherit this collection's clone state through InitStructureEx, with no
			// original. Under CloneIgnore they get the plain structure instead.
			if (!CloneIgnore) return new InitStructureEx(IsClone, CloneRootID, null, ObjectRoot, this);
			else return base.CreateOwnedObjectInitStructure();
		}

		#region ICloneableCollection
		protected virtual object CreateItemClone(object item, string cloneRootID, Serializable parent)
		{
			ICloneable cloneItem = item as ICloneable;
			if (cloneItem != null) return cloneItem.Create(cloneRootID, parent);
			return null;
		}

		ICloneable ICloneable.Create(string cloneRootID, Serializable parent)
		{
			// A clone always needs a root ID, so an empty cloneRootID throws.
			if (Convertible.IsEmpty(cloneRootID)) throw new Exception("Do not create clone on collection!");

			return CreateClone(cloneRootID, parent);
		}

		protected virtual CloneableCollection CreateClone(string cloneRootID, Serializable parent)
		{
			// The type needs a public parameterless constructor. If the instance is not a
			// CloneableCollection, nothing is linked and null is returned.
			CloneableCollection cloneCol = Activator.CreateInstance(GetType()) as CloneableCollection;

			if (cloneCol != null)
			{
				this.SetClone(cloneCol);
				this.SetCloneRootID(cloneRootID);

				cloneCol.SetCloneIgnore(this.CloneIgnore);
				cloneCol.Initialize(new InitStructureEx(true, cloneRootID, this, this.ObjectRoot, parent));

				if (!CloneIgnore)
				{
					int ic = m_list.Count;
					for (int i = 0; i < ic; i++)
					{
						// Items that are not ICloneable, or whose Create returns null, are left
						// out of the clone. They are added straight to m_list, and because the
						// clone is already marked IsClone this does not set the dirty flag.
						object itemClone = CreateItemClone(m_list[i], cloneRootID, cloneCol);
						if (itemClone != null) cloneCol.m_list.Add(itemClone);
					}
				}
				cloneCol.Validate();
			}

			return cloneCol;
		}

		void ICloneable.Commit()
		{
			Commit();
		}

		protected void Commit()
		{
			Update();
			Discard();
		}

		protected virtual void UpdateCloneItems()
		{
			// First pass, run backwards so removals do not shift indexes still to be visited. Any
			// original CloneableObject whose ID, or ID plus _CloneIDSuffix, is no longer in the
			// clone is removed.
			for (int i = Original.m_list.Count - 1; i >= 0; i--)
			{
				CloneableObject item = Original.m_list[i] as CloneableObject;
				if (item != null && ContainsDataObject(item.ID) < 0 && ContainsDataObject(item.ID + CloneableObject._CloneIDSuffix) < 0)
				{
					item.Remove();
				}
			}

			// Second pass: each clone item is updated and its Original is moved to index i. For
			// example, with clone [B, A] and original [A, B], at i=0 B is found at 1, removed and
			// reinserted at 0, giving [B, A]. At i=1, A is already in place.
			for (int i = 0; i < m_list.Count; i++)
			{
				ICloneable item = m_list[i] as ICloneable;
				if (item != null)
				{
					item.Update();

					// This relies on item.Update having given the item an Original that is a
					// DataObject.
					int origItemIndex = Original.ContainsDataObject(((DataObject)item.Original).ID);

					if (origItemIndex < 0)
					{
						Original.m_list.Insert(i, item.Original);
					}
					else if (origItemIndex != i)
					{
						Original.m_list.RemoveAt(origItemIndex);
						Original.m_list.Insert(i, item.Original);
					}
				}
			}
		}

		void ICloneable.Update()
		{
			Update();
		}

		protected virtual void Update()
		{
			if (Original == null)
			{
				// A clone with no original, such as a newly created collection, gets one here. Its
				// parent is the Original of this clone's ObjectParent, which therefore must be a
				// CloneableObject.
				SetOriginal(Activator.CreateInstance(GetType()) as CloneableCollection);
				if (Original != null)
				{
					Original.SetClone(this);
					Original.SetCloneRootID(CloneRootID);
					Original.Initialize(new InitStructure(ObjectRoot, ((CloneableObject)ObjectParent).Original));
				}
			}

			if (!CloneIgnore) UpdateCloneItems();
			Original.Validate();
		}

		void ICloneable.Discard()
		{
			Discard();
		}

		protected virtual void Discard()
		{
			if (!IsClone) throw new Exception("Applicable only on clones.");

			if (!CloneIgnore)
			{
				if (Original != null)
				{
					// Original items with no counterpart in the clone have their clone links
					// cleared rather than being removed. During Commit, Update has already removed
					// them.
					for (int i = Original.m_list.Count - 1; i >= 0; i--)
					{
						CloneableObject item = Original.m_list[i] as CloneableObject;
						if (item != null && ContainsDataObject(item.ID) < 0 && ContainsDataObject(item.ID + CloneableObject._CloneIDSuffix) < 0)
						{
							((ICloneable)item).ResetObjectHierarchy();
						}
					}
				}

				for (int i = 0; i < m_list.Count; i++)
				{
					ICloneable item = m_list[i] as ICloneable;
					if (item != null)
					{
						item.Discard();
					}
				}
			}

			// Clearing the original's link makes HasClone false and lets CloneIgnore be set again.
			if (Original != null) Original.ResetProperties();

			Dispose();
		}

		void ICloneable.ResetProperties()
		{
			ResetProperties();
		}

		protected virtual void ResetProperties()
		{
			SetClone(null);
			SetCloneRootID(Convertible.EmptyString);
		}

		void ICloneable.ResetObjectHierarchy()
		{
			ResetObjectHierarchy();
		}

		protected virtual void ResetObjectHierarchy()
		{
			// Clears the links depth first through every cloneable item, then on this collection.
			if (!CloneIgnore)
			{
				for (int i = 0; i < m_list.Count; i++)
				{
					ICloneable item = m_list[i] as ICloneable;
					if (item != null)
					{
						item.ResetObjectHierarchy();
					}
				}
			}

			ResetProperties();
		}
		#endregion
	}
}
