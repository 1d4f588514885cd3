using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Base of the business objects shown in an explorer tree: the node's name and icon, its
	/// children, and the insert, rename and delete commands of the tree.
	/// </summary>
	public abstract class BCExplorerBase : BCObjectBase
	{
		protected BCExplorerBase(object data) : base(data)
		{
		}

		/// <summary>
		/// Key of the node's icon in the graphics service.
		/// </summary>
		public virtual string IconKey
		{
			get { return null; }
		}

		/// <summary>
		/// Key of a small icon shown in front of the node's icon (null: none).
		/// </summary>
		public virtual string PrefixIconKey
		{
			get { return null; }
		}

		public virtual string PrefixIconToolTip
		{
			get { return null; }
		}

		/// <summary>
		/// The ID of the node in the explorer (the object's ID unless overridden).
		/// </summary>
		public virtual string ExplorerID
		{
			get { return ID; }
		}

		/// <summary>
		/// Children of equal priority are ordered by name; lower priorities come first.
		/// </summary>
		public virtual int SortingPriority
		{
			get { return 0; }
		}

		/// <summary>
		/// The kind of the object (the data object's class name unless overridden).
		/// </summary>
		public virtual string Type
		{
			get { return UnderlyingData != null ? UnderlyingData.GetType().Name : GetType().Name; }
		}

		/// <summary>
		/// Orders this object's children after their sorting priority; null orders them by name.
		/// </summary>
		public virtual System.Collections.IComparer Comparer
		{
			get { return null; }
		}

		/// <summary>
		/// The data object of the parent node.
		/// </summary>
		public virtual IMember ParentData
		{
			get { return Data != null ? Data.Owner as IMember : null; }
		}

		/// <summary>
		/// The child nodes.
		/// </summary>
		public virtual BCExplorerBase[] GetChildren()
		{
			return new BCExplorerBase[0];
		}

		/// <summary>
		/// The root of the tree this object is in: the nearest root among its parents.
		/// </summary>
		public virtual BCExplorerRootBase GetContextRoot()
		{
			for (IMember parent = ParentData; parent != null; parent = parent.Owner as IMember)
			{
				BCExplorerRootBase root = CDataAccessServiceProvider.Instance.CreateBusinessClass(parent) as BCExplorerRootBase;
				if (root != null)
					return root;
			}
			DataAccessPort port = CDataAccessServiceProvider.Instance.DocumentPort;
			return port.IsLoaded ? port.DocumentRoot : null;
		}

		/// <summary>
		/// The tree node of this object (with its children when updateImmediately).
		/// </summary>
		public virtual RCBase GetRenderClass(object sender, IconDisplayFormat iconFormat, bool updateImmediately)
		{
			return new RCBase(this, iconFormat, updateImmediately, sender);
		}

		/// <summary>
		/// True when the node is expanded when the tree is built.
		/// </summary>
		public virtual bool StartExpanded
		{
			get { return false; }
		}

		public virtual bool IsRenameEnabled
		{
			get { return false; }
		}

		public virtual bool IsDeleteEnabled
		{
			get { return false; }
		}

		public virtual bool OpenEditorOnInsert
		{
			get { return false; }
		}

		public virtual bool DeleteValidation()
		{
			return true;
		}

		/// <summary>
		/// Renames the objects of info; true when it was done. The base renames the data object.
		/// </summary>
		public virtual bool Rename(RenameInfo info)
		{
			if (!IsRenameEnabled)
				return false;
			foreach (BCExplorerBase bc in info.RenameList)
				bc.Name = info.NewName;
			info.UpdateList = info.RenameList;
			return true;
		}

		/// <summary>
		/// Deletes the objects of info; true when it was done. The base removes the data objects
		/// from their owners.
		/// </summary>
		public virtual bool Delete(DeleteInfo info)
		{
			if (!IsDeleteEnabled)
				return false;
			List<BCExplorerBase> refresh = new List<BCExplorerBase>();
			foreach (BCExplorerBase bc in info.DeleteList)
			{
				IMember parent = bc.ParentData;
				if (bc.Data != null)
					bc.Data.Remove();
				bc.Status |= BusinessClassStatus.Deleted;
				BCExplorerBase parentBC = parent == null ? null : CDataAccessServiceProvider.Instance.CreateBusinessClass(parent) as BCExplorerBase;
				if (parentBC != null)
					refresh.Add(parentBC);
			}
			info.DeleteNotificationList = info.DeleteList;
			info.RefreshList = refresh.ToArray();
			return true;
		}

		/// <summary>
		/// Inserts a new child; true when it was done (the inserted objects go to info). The base
		/// inserts nothing.
		/// </summary>
		public virtual bool Insert(InsertInfo info)
		{
			return false;
		}
	}
}
