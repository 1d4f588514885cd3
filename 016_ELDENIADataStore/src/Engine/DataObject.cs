//********************************************************************
// DataObject is the base class for all DataObjects in automation system
// needing unique ID and being located in database.
//********************************************************************

using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Serialization;

namespace ELDENIA.DataStore.Engine
{
	[ComVisible(false)]
	public abstract class DataObject : SerializableObject, IRemovable, IDataObject, IMemberMutable
	{	
		#region Constructors
		protected DataObject()
		{}
		#endregion

		#region Disposal
		/// <summary>
		/// Release unmanaged resources...
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				// The ID is removed from the global object list first, because base disposal
				// clears the property slots it reads.
				UnRegisterID();
			}
			base.Dispose (disposing);
		}
		#endregion

		#region Data members properties
		[IndexerPropertyAttribute]
		public string ID
		{
			get { return Properties[IndexerProperty.Id] as string; }
		}

		protected virtual void SetID(string value)
		{
			// The ID can be assigned only once. Later changes must go through ReRegisterID.
			if(ID!=null)
				throw new Exception("ID already set.");

			// A null value leaves the ID unset and unregistered.
			if(value!=null) 
			{
				Properties[IndexerProperty.Id] = value;
				RegisterID();
			}
		}

		[XmlIgnore]
		public object Owner
		{
			get { return ObjectOwner; }
		}

		[XmlIgnore]
		public object Root
		{
			get { return ObjectRoot; }
		}

		[XmlIgnore]
		public virtual string Name
		{
			get 
			{
				throw new NotImplementedException("Property Name is not implemented.");
			} 
			set
			{ 
				throw new NotImplementedException("Property Name is not implemented.");
			}
		}
		#endregion

	    #region Search

		public bool IsUsed
		{
			get { return CheckForReferences(true).Length>0; }
		}

		public string[] IsUsedBy
		{
			get { return CheckForReferences(false); }
		}

		protected virtual string[] CheckForReferences(bool returnOnFirst)
		{
			return new string[0];
		}

		/// <summary>
		/// Checks if value of Owned property is unique among other data members in collection.
		/// <param name="target">Value is unique within this instance.</param>
		/// <param name="typeProperties">Property type information.</param>
		/// <param name="collectionPropertyIndex">Property index of looked collection</param>
		/// <param name="ownedObjectPropertyName">Property ownedObjectPropertyName of ownedObject to be examined for uniqueness</param>
		/// <param name="value">Value of owner property to be examined.</param>
		/// <returns>Data member properties value is unique among other data members.</returns>
		protected bool IsOwnedObjectPropertyUnique(SerializableObject target, TypePropertiesArray typeProperties, int collectionPropertyIndex, string ownedObjectPropertyName, object value)
		{
		    return IsOwnedObjectPropertyUnique(target, typeProperties, collectionPropertyIndex,
		                                       typeProperties.GetIndex(ownedObjectPropertyName), value);

		}

		/// <summary>
		/// Checks if value of Owned property is unique among other data members in collection.
		/// <param name="target">Value is unique within this instance.</param>
		/// <param name="typeProperties">Property type information.</param>
		/// <param name="collectionPropertyIndex">Property index of looked collection</param>
		/// <param name="ownedObjectPropertyIndex">Property index of ownedObject to be examined for uniqueness</param>
		/// <param name="value">Value of owner property to be examined.</param>
		/// <returns>Data member properties value is unique among other data members.</returns>
		protected bool IsOwnedObjectPropertyUnique(SerializableObject target, TypePropertiesArray typeProperties, int collectionPropertyIndex, int ownedObjectPropertyIndex, object value)
		{
			return ((IUniqueness)Properties[collectionPropertyIndex]).IsObjectPropertyUnique(target,typeProperties,ownedObjectPropertyIndex,value,Comparer.DefaultComparer);
		}

		/// <summary>
		/// Checks if value of owned data member is unique within parent collection...
		/// </summary>
		/// <param name="parent">Parent object.</param>
		/// <param name="index">Parent object property index.</param>
		/// <param name="value">Value to look for.</param>
		/// <returns>Checked value</returns>
		protected bool IsPropertyOwnerUnique(Serializable parent, int index, object value)
		{
		    // When there is no parent, or the parent is an ordinary object rather than a
		    // collection, there is nothing to compare against, so the value counts as unique.
		    if (parent == null ||  parent is SerializableObject)
		        return true;
		    return ((IUniqueness) parent).IsObjectPropertyUnique(this, TypeProperties, index, value,
		                                                         Comparer.DefaultComparer);
		}

		/// <summary>
		/// Checks if value of single member property is unique...
		/// </summary>
		protected bool IsPropertyUnique(int index, object value)
		{
			switch(TypeProperties[index].Uniqueness)
			{
				case Scope.Owner:		return IsPropertyOwnerUnique(ObjectParent,index,value);
				case Scope.Class:		return ((IUniqueness)RootSerializer).IsObjectPropertyUnique(this,TypeProperties,index,value,Comparer.DefaultComparer);				
				case Scope.External:	return ((IUniqueness)RootSerializer.EOL).IsObjectPropertyUnique(this,TypeProperties,index,value,Comparer.DefaultComparer);				
				default:				return true;
			}
		}

        /// <summary>
        /// Generate property value if it is not already defined. This method will not generate values for external properties such as ID
        /// </summary>
        /// <param name="index">Property index</param>
        /// <param name="value">Property value</param>
        /// <returns>Property value</returns>
        protected object GenerateUniquePropertyValue(int index, object value)
        {
            switch (TypeProperties[index].Uniqueness)
            {
                case Scope.Owner: return ((IUniqueness)ObjectParent).GenerateUniqueValue(this, TypeProperties, index, value, Comparer.DefaultComparer);
                case Scope.Class: return ((IUniqueness)RootSerializer).GenerateUniqueValue(this, TypeProperties, index, value, Comparer.DefaultComparer);
                case Scope.External: return ((IUniqueness)RootSerializer.EOL).GenerateUniqueValue(this, TypeProperties, index, value, Comparer.DefaultComparer);
                // When there is no uniqueness scope the result is null, and SetProperty would then
                // store the default or reject the value.
                default: return null;
            }
        }
		#endregion
		#region Automation-system specific methods...
		/// <summary>
		/// Property setting function...
		/// </summary>
		/// <param name="index">Property index.</param>
		/// <param name="value">Property value.</param>
		protected override void SetProperty(int index, object value)
		{		
			SetProperty(index,value,true,true);			
		}

		protected void SetProperty(int index, object value, bool testUniqueness, bool setDirty)
		{	
			object oldValue = Properties[index];
			//IMPORTANT: Only if changed takes action...
			if((Convertible.IsEmpty(oldValue) && !Convertible.IsEmpty(value)) || (oldValue!=null && !oldValue.Equals(value)))
			{
				//Check if object uniqueness scope is satisfied...
				if(testUniqueness && !IsPropertyUnique(index,value))
				{
				    // A non-unique value is replaced by a generated one when the property allows
				    // it. Otherwise the assignment fails before anything is stored.
				    if(TypeProperties[index].GenerateValue)
				        value = GenerateUniquePropertyValue(index,value);
				    else
					    throw new Exception(TypeProperties[index].Name+" property set: Not unique!");
				}
				base.SetProperty(index,value);
	
				if(setDirty) RootSerializer.IsDirty = true;
			}
		}
		#endregion

		#region Id handling
		protected void RegisterID()
		{
			// Empty IDs are never registered.
			if(ID!=null && ID!="")
				RootSerializer.GOL.Add(this.ClassID,ID,this);
		}

		protected void UnRegisterID()
		{
			if(ID!=null && RootSerializer.GOL.ContainsKey(this.ClassID,ID))
				RootSerializer.GOL.Remove(this.ClassID,ID);
		}

		protected void ReRegisterID(string value)
		{
			if(value!=ID)
			{
				UnRegisterID();
				//IMPORTANT: Direct property assignment...
				Properties[IndexerProperty.Id] = value;
				RegisterID();
			}
		}
		#endregion

		#region ExternalID handling
		protected void RegisterExternalID(string id)
		{
			//IMPORTANT: If ID is not initialized then just skip operation...
			if(!Convertible.IsEmpty(id)) RootSerializer.EOL.Add(id,this);
		}

		protected void UnRegisterExternalID(string id)
		{
			//IMPORTANT: If ID is not initialized then just skip operation...
			if(!Convertible.IsEmpty(id)) RootSerializer.EOL.Remove(id);
		}

		protected void SetExternalID(int index, string value)
		{
			// The old external ID is unregistered before the new one is set, so the global object
			// list never holds both. Registration uses the stored value, which may be the default
			// or a generated one rather than the value passed in.
			string oldID = (string)Properties[index];
			if(value!=oldID)
			{
				//Unregister old ID
				UnRegisterExternalID(oldID);

				//Set new ID
				try
				{
					SetProperty(index,value);
				}
				catch
				{
					RegisterExternalID(oldID);
					throw;
				}

				//Register new ID 
				RegisterExternalID((string)Properties[index]);
			}
		}

		protected void ValidateExternalID(int index)
		{   
			string id = (string)Properties[index];
			//IMPORTANT: If ID is not initialized then assign ClassName.1 to it...
			if(Convertible.IsEmpty(id))
                SetExternalID(index, GetType().Name.ToUpper() + ".1");
		}
		#endregion

		#region ClassIndexes handling
		protected void RegisterClassIndex(int classIndex)
		{
			int regIndx = RootSerializer.ClassIndexes.IndexOf(ClassID,ID);
			//IMPORTANT: Check if not registered already (most common case).
			if(regIndx == -1)
				RootSerializer.ClassIndexes.AddAt(ClassID,ID,classIndex);
		}

		protected void ValidateClassIndexProperty(ClassIndexProperty property)
		{
			int classIndex = (int)Properties[property.Index];
			// The value -1 marks an unassigned class index. A new index is then allocated and
			// stored directly.
			if(classIndex==-1)
				Properties[property.Index] = RootSerializer.ClassIndexes.Add(ClassID,ID);
		}
		#endregion

		#region My data members...
		#region Validation
		protected override void ValidateDataProperty(DataProperty property)
		{		
			// Base validation runs first, so ordinary empty slots are filled before class indexes
			// and external IDs are handled.
			base.ValidateDataProperty (property);

			if(property is ClassIndexProperty)
				ValidateClassIndexProperty((ClassIndexProperty)property);
			else if(property is ExternalProperty)
				ValidateExternalID(property.Index);
		}

		protected override void Validate()
		{
			//IMPORTANT: ID has to be set before any other property since all of
			//them can be dependent on ID because of Unique property check...
            if (ID == null)
                SetID(RootSerializer.GOL.GenerateNewID(ClassID));
            base.Validate();
		}
		#endregion

		#region Deserialization
		protected override bool DeserializeDataProperty(XmlReader reader, DataProperty dProperty)
		{
			bool deserialized = base.DeserializeDataProperty(reader, dProperty);
			// Registration happens as each property element is read, so the ID, class index and
			// external ID registrations match the values just loaded.
			if(dProperty.Index == IndexerProperty.Id)
                 RegisterID();
			else if(dProperty is ClassIndexProperty)
				RegisterClassIndex((int)Properties[dProperty.Index]);
			else if(dProperty is ExternalProperty)
				RegisterExternalID((string)Properties[dProperty.Index]);
			return deserialized;
		}
		#endregion    

		#region Data members removal
		#region Overloading possible
		[Obsolete("Do not use this method. Use rather method RemoveSingleOwnerMember(DataObject deleteTarget). Property name is no longer required.")]
		protected void RemoveSingleOwnerMember(DataObject deleteTarget, string propertyName)
		{
			RemoveSingleOwnerMember(deleteTarget,new ObjectPropertyInfo((SerializableObject)deleteTarget.ObjectParent,propertyName));
		}

		protected void RemoveSingleOwnerMember(DataObject deleteTarget, params ObjectPropertyInfo[] propInfos)
		{
			// Every slot that refers to the target is cleared before its hierarchy is removed and
			// it is disposed.
			foreach(ObjectPropertyInfo info in propInfos)
				info.PropertyValue = null;
				
			deleteTarget.RemoveObjectHierarchy(deleteTarget);
			deleteTarget.Dispose();
		}
		#endregion

		protected void RemoveSingleOwnerMember(DataObject deleteTarget)
		{			
			ObjectPropertyInfo[] props = ((ISearchable)deleteTarget.ObjectParent).Search(delegate(object property)
                                                                                             {
                                                                                                 // Matches by reference, so only slots holding this
                                                                                                 // exact instance are found.
                                                                                                 return property == deleteTarget;
                                                                                             }, false);
			RemoveSingleOwnerMember(deleteTarget,props);
		}
		#endregion

		#region DataObject required methods...
		/// <summary>
		/// Remove class indexes from Serializable class indexes array...
		/// </summary>
		protected virtual void RemoveIndex(int classIndex)
		{
			if(RootSerializer.ClassIndexes.IndexOf(ClassID,ID)>-1)
				RootSerializer.ClassIndexes.RemoveAt(ClassID,classIndex);
		}

		/// <summary>
		/// Removing object class restrictions from serializable object like only one object of this class 
		/// can be associated with...
		/// </summary>
		protected virtual void CheckRemoveCardinalityRestrictions(DataObject deleteTarget)
		{}

		/// <summary>
		/// Removing object class related resources form serializable object like unregistering 
		/// </summary>
		protected virtual void RemoveObjectResources(DataObject deleteTarget)
		{}

		/// <summary>
		/// Removing object class restrictions and related resource...
		/// </summary>
		protected virtual void RemoveObjectHierarchy(DataObject deleteTarget)
		{	
			// Cardinality checks run before any resources are released, so an override that throws
			// aborts the removal while everything is still intact.
			CheckRemoveCardinalityRestrictions(deleteTarget);
			
			for(int i=0;i<Properties.Length;i++)
			{
				DataProperty dProperty = TypeProperties[i];
				
				switch(dProperty.Type)
				{
					case DataPropertyType.Primitive:
						// Class indexes and external IDs are released here. Children held in
						// object slots are removed recursively and then disposed.
						if(dProperty is ClassIndexProperty)
							RemoveIndex((int)Properties[i]);
						else if(dProperty is ExternalProperty)
							UnRegisterExternalID((string)Properties[i]);
						break;

					case DataPropertyType.Object:
						if(Properties[i]!=null)
						{
							((IRemovable)Properties[i]).RemoveObjectHierarchy(deleteTarget);
							((IDisposable)Properties[i]).Dispose();
						}
						break;
				}
			}
				
			RemoveObjectResources(deleteTarget);
		}

        
		void IRemovable.RemoveObjectHierarchy(DataObject deleteTarget)
		{
			RemoveObjectHierarchy(deleteTarget);
		}
		#endregion

		#region IDataObject required methods
		/// <summary>
		/// Removes object...
		/// </summary>
		public virtual void Remove()
		{
			//IMPORTANT: Owner has to call this method only!!!
			if(ObjectParent is IOwnerMemberCollection)
				((IOwnerMemberCollection)ObjectParent).Remove(this);
			else
				RemoveSingleOwnerMember(this);
		}

		string IDataObject.IDPrefix
		{
			get { return ClassID; }
		}
		#endregion
		#endregion

		#region Hint support...
		public override string ToString()
		{
			return ID;
		}
		#endregion
	}
}
