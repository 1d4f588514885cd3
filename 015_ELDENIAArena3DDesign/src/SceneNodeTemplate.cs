/*
 * Defines a data-store object type whose properties live in indexed slots, and guards its deletion
 * against objects that point to it. The static constructor builds one property table for the "33"
 * prefix, and every instance reports that shared table. Each accessor reads a slot from Properties
 * and casts it, or writes through SetProperty. CheckForReferences lists the IDs of Entity,
 * Resource, GlobalVariable and Transporter objects whose Template is this very instance.
 * CheckRemoveCardinalityRestrictions throws if any such object would outlive a delete.
 */
using System;
using System.Collections;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	public class SceneNodeTemplate : DSBase
	{
		public const string IdPrefix = "33";

		/// <summary>
		/// Shared by all instances and filled once by the static constructor; the instance
		/// TypeProperties override hands back this same table.
		/// </summary>
		private static TypePropertiesArray m_TypeProperties;
		public static TypePropertiesArray TypePropertiesInfo {
			get { return m_TypeProperties; }
		}

		/// <summary>
		/// The static constructor runs before the type is first used, so TypePropertiesInfo is
		/// already set when any instance exists.
		/// </summary>
		static SceneNodeTemplate() {
			m_TypeProperties = GetTypeProperties(typeof (SceneNodeTemplate), IdPrefix);
		}

		protected override TypePropertiesArray TypeProperties {
			get {return m_TypeProperties;}
		}

		protected override string ClassID {
			get {return SceneNodeTemplate.IdPrefix;}
		}

		[DataProperty((int)PropertyList.SceneNodeTemplate.IsDefault), DefaultValue(false)]
		public bool IsDefault {
			// The getter casts the slot straight to bool, so the slot must hold a bool value.
			get {return (bool)Properties[(Int32)PropertyList.SceneNodeTemplate.IsDefault];}
			set {SetProperty((Int32)PropertyList.SceneNodeTemplate.IsDefault, value);}
		}

		[DataProperty((int)PropertyList.SceneNodeTemplate.Name), Uniqueness(Scope.LowerParent, GenerateValue = true)]
		public override string Name {
			get {return (String)Properties[(Int32)PropertyList.SceneNodeTemplate.Name];}
			set {SetProperty((Int32)PropertyList.SceneNodeTemplate.Name, value);}
		}

		[EnumProperty((int)PropertyList.SceneNodeTemplate.Type)]
		public SceneNodeType Type {
			get {return (SceneNodeType)Properties[(Int32)PropertyList.SceneNodeTemplate.Type];}
			set {SetProperty((Int32)PropertyList.SceneNodeTemplate.Type, value);}
		}

		/// <summary>
		/// There is no setter, so callers change the states through the returned collection rather
		/// than by replacing it.
		/// </summary>
		[ObjectProperty((int)PropertyList.SceneNodeTemplate.States)]
		public SceneNodeTemplateStates States {
			get {return (SceneNodeTemplateStates)Properties[(Int32)PropertyList.SceneNodeTemplate.States];}
		}

		/// <summary>
		/// Delegates to the base uniqueness check with the States slot and the SceneNodeState
		/// property table, comparing on the property called "Name".
		/// </summary>
		public bool  IsSceneNodeStateNameUnique(SceneNodeState target, String val) {
			return IsOwnedObjectPropertyUnique(target, SceneNodeState.TypePropertiesInfo, (Int32)PropertyList.SceneNodeTemplate.States,
															  "Name", val);
		}

		/// <summary>
		/// Starts from the base class's list, then scans four global object tables for objects
		/// whose Template is this instance, and returns their IDs; an empty array means nothing
		/// refers to this template.
		/// </summary>
		protected override string[] CheckForReferences(bool returnOnFirst)
		{
			// gather references to this object from within this object hierarchy.
			ArrayList list = new ArrayList(base.CheckForReferences(returnOnFirst));
			// With returnOnFirst set, any hit from the base check ends the search at once;
			// otherwise those IDs stay in the list and the scans below add to it.
			if (list.Count > 0) {
				if (returnOnFirst) {
					return (string[])(list.ToArray(typeof(string)));
				}
			}

			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(Entity.IdPrefix)) {
				Entity target = (Entity)de.Value;
				// ReferenceEquals matches only this exact instance, not an equal copy; a null
				// Template is skipped first.
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					list.Add(target.ID);
					if (returnOnFirst) return (string[])(list.ToArray(typeof(string)));
				}
			}
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(Resource.IdPrefix)) {
				Resource target = (Resource)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					list.Add(target.ID);
					if (returnOnFirst) return (string[])(list.ToArray(typeof(string)));
				}
			}
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(GlobalVariable.IdPrefix)) {
				GlobalVariable target = (GlobalVariable)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					list.Add(target.ID);
					if (returnOnFirst) return (string[])(list.ToArray(typeof(string)));
				}
			}
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(Transporter.IdPrefix)) {
				Transporter target = (Transporter)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					list.Add(target.ID);
					if (returnOnFirst) return (string[])(list.ToArray(typeof(string)));
				}
			}


			return (string[])(list.ToArray(typeof(string)));
		}

		/// <summary>
		/// Called with the object about to be deleted, and runs the base check first. A referring
		/// object is allowed only if it is deleteTarget itself or sits somewhere under
		/// deleteTarget, so it disappears in the same delete; any other referrer throws.
		/// </summary>
		protected override void CheckRemoveCardinalityRestrictions(DataObject deleteTarget)
		{
			base.CheckRemoveCardinalityRestrictions(deleteTarget);

			// Enforce cardinality restrictions.
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(Entity.IdPrefix)) {
				Entity target = (Entity)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					if (!System.Object.ReferenceEquals(target, deleteTarget)) {
						bool delTargetInHierarchy = false;
						// Walks the Owner chain upward until ObjectRoot. Example: Entity E owned
						// by folder F, owned by the root; deleting F finds F as E.Owner and allows
						// it, while deleting an unrelated object finds no match and throws.
						for (IAssociation parent = target.Owner; !System.Object.ReferenceEquals(parent, this.ObjectRoot); parent=parent.Owner) {
							if (System.Object.ReferenceEquals(parent, deleteTarget)) {
								delTargetInHierarchy = true;
								break;
							}
						}
						if (!delTargetInHierarchy) {
							throw new Exception("Operation disallowed due to cardinality restrictions.");
						}
					}
				}
			}
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(Resource.IdPrefix)) {
				Resource target = (Resource)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					if (!System.Object.ReferenceEquals(target, deleteTarget)) {
						bool delTargetInHierarchy = false;
						for (IAssociation parent = target.Owner; !System.Object.ReferenceEquals(parent, this.ObjectRoot); parent=parent.Owner) {
							if (System.Object.ReferenceEquals(parent, deleteTarget)) {
								delTargetInHierarchy = true;
								break;
							}
						}
						if (!delTargetInHierarchy) {
							throw new Exception("Operation disallowed due to cardinality restrictions.");
						}
					}
				}
			}
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(GlobalVariable.IdPrefix)) {
				GlobalVariable target = (GlobalVariable)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					if (!System.Object.ReferenceEquals(target, deleteTarget)) {
						bool delTargetInHierarchy = false;
						for (IAssociation parent = target.Owner; !System.Object.ReferenceEquals(parent, this.ObjectRoot); parent=parent.Owner) {
							if (System.Object.ReferenceEquals(parent, deleteTarget)) {
								delTargetInHierarchy = true;
								break;
							}
						}
						if (!delTargetInHierarchy) {
							throw new Exception("Operation disallowed due to cardinality restrictions.");
						}
					}
				}
			}
			foreach (DictionaryEntry de in RootSerializer.GOL.GetDataObjectHashtable(Transporter.IdPrefix)) {
				Transporter target = (Transporter)de.Value;
				if (null != target.Template && System.Object.ReferenceEquals(target.Template, this)) {
					if (!System.Object.ReferenceEquals(target, deleteTarget)) {
						bool delTargetInHierarchy = false;
						for (IAssociation parent = target.Owner; !System.Object.ReferenceEquals(parent, this.ObjectRoot); parent=parent.Owner) {
							if (System.Object.ReferenceEquals(parent, deleteTarget)) {
								delTargetInHierarchy = true;
								break;
							}
						}
						if (!delTargetInHierarchy) {
							throw new Exception("Operation disallowed due to cardinality restrictions.");
						}
					}
				}
			}


		}

		/// <summary>
		/// Adds nothing to the base removal.
		/// </summary>
		protected override void RemoveObjectHierarchy(DataObject deleteTarget)
		{
			base.RemoveObjectHierarchy(deleteTarget);

		}
	}
}
