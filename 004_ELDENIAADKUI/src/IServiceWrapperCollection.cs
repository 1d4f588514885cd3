using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace ELDENIA.ADK.UI
{
	#region ServiceWrapperDictionary
	/// <summary>
	/// Represents a collection of IServiceWrapper.
	/// </summary>
	public class ServiceWrapperDictionary : IEnumerable
	{
		#region Events

		/// <summary>
		/// These are public delegate fields rather than events, so any caller can invoke or
		/// overwrite them; each receives the key and the wrapper being changed.
		/// </summary>
		public DictionaryChange Adding;
		public DictionaryChange Added;
		public DictionaryChange Removing;
		public DictionaryChange Removed;

		#endregion

		#region Construction
		public ServiceWrapperDictionary()
		{
			// SortedList keeps entries ordered by service ID, so enumeration and the int indexer
			// follow ID order rather than insertion order.
			m_list = new SortedList();
		}
		#endregion


		#region Overrides

		#region IEnumerable overrides

		/// <summary>
		/// Each item enumerated is a DictionaryEntry whose Value is the wrapper, not the wrapper
		/// itself.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return m_list.GetEnumerator();
		}

		#endregion
		#endregion

		#region Properties

		/// <summary>
		/// Gets the ServiceWrapper from its id.
		/// </summary>
		public IServiceWrapper this[string serviceId]
		{
			get
			{
				// A missing ID yields null from SortedList, which is turned into an
				// ArgumentException; a null ID throws from SortedList itself.
				IServiceWrapper result = (IServiceWrapper)m_list[serviceId];
				if (result == null)
					throw new ArgumentException("ServiceProviderID='" + serviceId + "' doesn't exist.", "serviceId");

				return result;
			}
		}

		/// <summary>
		/// Gets the ServiceWrapper from the service type.
		/// </summary>
		public IServiceWrapper this[Type service]
		{
			get 
			{
				// Looks up by the short type name only, so services are expected to be registered
				// under their type's Name.
				return this[service.Name];
			}
		}

		/// <summary>
		/// Gets the ServiceWrapper at the specified index.
		/// </summary>
		public IServiceWrapper this[int index]
		{
			get
			{
				// Index is a position in ID sort order, and an out-of-range index throws.
				return (IServiceWrapper)m_list.GetByIndex(index);
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// A null PackageId returns every wrapper whatever the inverted flag; otherwise inverted
		/// selects wrappers from other packages, e.g. "A" with inverted true returns all but
		/// package A's.
		/// </summary>
		public IServiceWrapper[] CreateServiceWrapperList(string PackageId, bool inverted)
		{
			ArrayList wrappers = new ArrayList();
			IServiceWrapper wrapper;
			foreach (DictionaryEntry entry in this)
			{
				wrapper = entry.Value as IServiceWrapper;
				if (PackageId == null ||
					(inverted && wrapper.PackageId != PackageId) ||
					(inverted == false && wrapper.PackageId == PackageId))
				{
					wrappers.Add(wrapper);
				}
			}
			return (IServiceWrapper[])wrappers.ToArray(typeof(IServiceWrapper));
		}

		/// <summary>
		/// Retrieves the number of IServiceWrapper in the collection.
		/// </summary>
		public int Count
		{
			get
			{
				return m_list.Count;
			}
		}

		/// <summary>
		/// Adds a service to the collection.
		/// </summary>
		public void Add(IServiceWrapper service)
		{
			// Adding runs before the insert, so a handler sees the wrapper before it is stored; a
			// duplicate ID still fires Adding and then throws from SortedList.Add, so Added never
			// fires.
			OnAdding(service.ID, service);
			m_list.Add(service.ID, service);
			OnAdded(service.ID, service);
		}

		/// <summary>
		/// Stops at the first duplicate, leaving earlier wrappers from the sequence already added.
		/// </summary>
		public void AddRange(IEnumerable<IServiceWrapper> wrappers)
		{
			foreach (var wrapper in wrappers)
				this.Add(wrapper);
		}

		/// <summary>
		/// Removes a IServiceWrapper from the collection.
		/// </summary>
		public void Remove(IServiceWrapper service)
		{
			// Removing and Removed fire even when the ID is absent, since SortedList.Remove
			// ignores missing keys.
			OnRemoving(service.ID, service);
			m_list.Remove(service.ID);
			OnRemoved(service.ID, service);
		}

		/// <summary>
		/// Removes all objects from the collection.
		/// </summary>
		public void Clear()
		{
			// Clears without firing Removing or Removed.
			m_list.Clear();
		}

		/// <summary>
		/// Determines whether a IServiceWrapper with the specified ID is in the collection.
		/// </summary>
		public bool Contains(string serviceId)
		{
			return m_list.ContainsKey(serviceId);
		}

		/// <summary>
		/// Gets the number of IServiceWrapper having the specified packageId in the collection.
		/// </summary>
		public int PackageCount(string packageId)
		{
			int result = 0;

			foreach (DictionaryEntry entry in m_list)
			{
				IServiceWrapper service = entry.Value as IServiceWrapper;
				// Compares by string equality, so a null packageId counts wrappers whose PackageId
				// is null.
				if (service.PackageId == packageId)
					result++;
			}
			return result;
		}
		#endregion

		#region Overridables

		protected virtual void OnAdding(object key, object value)
		{
			if (Adding != null)
				Adding(key, value);
		}

		protected virtual void OnAdded(object key, object value)
		{
			if (Added != null)
				Added(key, value);
		}

		protected virtual void OnRemoving(object key, object value)
		{
			if (Removing != null)
				Removing(key, value);
		}

		protected virtual void OnRemoved(object key, object value)
		{
			if (Removed != null)
				Removed(key, value);
		}

		#endregion

		#region Private data

		private SortedList m_list;

		#endregion

	}
	#endregion

	#region ManagerDriverWrapperList
	/// <summary>
	/// Represents a collection of IManagerDriverWrapper.
	/// </summary>
	public class ManagerDriverWrapperDictionary : IEnumerable
	{
		#region Events
		public DictionaryChange Adding;
		public DictionaryChange Added;
		public DictionaryChange Removing;
		public DictionaryChange Removed;
		#endregion

		#region Construction
		/// <summary>
		/// Keys are the int driver indices, so ordering and lookup follow DriverIndex.
		/// </summary>
		public ManagerDriverWrapperDictionary()
		{
			m_list = new SortedList();
		}
		#endregion


		#region Overrides

		#region IEnumerable overrides

		IEnumerator IEnumerable.GetEnumerator()
		{
			return m_list.GetEnumerator();
		}

		#endregion
		#endregion
		#region Indexers

		/// <summary>
		/// Gets the ManagerDriverWrapper from its driver index.
		/// </summary>
		public IManagerDriverWrapper this[int driverIndex]
		{
			get
			{
				// Looks up by DriverIndex key, not by position; an absent key returns null.
				return (IManagerDriverWrapper)m_list[driverIndex];
			}
		}

		#endregion
		#region Methods

		/// <summary>
		/// Unlike the indexer, this takes a position in DriverIndex sort order.
		/// </summary>
		public IManagerDriverWrapper GetByIndex(int index)
		{
			return (IManagerDriverWrapper)m_list.GetByIndex(index);
		}

		/// <summary>
		/// Adds a wrapper to the collection.
		/// </summary>
		public void Add(IManagerDriverWrapper wrapper)
		{
			// A duplicate DriverIndex fires Adding, then throws from SortedList.Add, so Added
			// never fires.
			OnAdding(wrapper.DriverIndex, wrapper);
			m_list.Add(wrapper.DriverIndex, wrapper);
			OnAdded(wrapper.DriverIndex, wrapper);
		}

		public void AddRange(IEnumerable<IManagerDriverWrapper> wrappers)
		{
			foreach (var wrapper in wrappers)
				this.Add(wrapper);
		}

		/// <summary>
		/// Removes a IManagerDriverWrapper from the collection.
		/// </summary>
		public void Remove(IManagerDriverWrapper wrapper)
		{
			OnRemoving(wrapper.DriverIndex, wrapper);
			m_list.Remove(wrapper.DriverIndex);
			OnRemoved(wrapper.DriverIndex, wrapper);
		}

		/// <summary>
		/// Gets the number of driver wrappers in the list.
		/// </summary>
		public int Count
		{
			get
			{
				return m_list.Count;
			}
		}

		/// <summary>
		/// Determines whether IManagerDriverWrapper with the specified driverIndex is in the collection.
		/// </summary>
		public bool Contains(int driverIndex)
		{
			return m_list.Contains(driverIndex);
		}
		#endregion

		#region Overridables

		protected virtual void OnAdding(object key, object value)
		{
			if (Adding != null)
				Adding(key, value);
		}

		protected virtual void OnAdded(object key, object value)
		{
			if (Added != null)
				Added(key, value);
		}

		protected virtual void OnRemoving(object key, object value)
		{
			if (Removing != null)
				Removing(key, value);
		}

		protected virtual void OnRemoved(object key, object value)
		{
			if (Removed != null)
				Removed(key, value);
		}

		#endregion

		#region Private data

		private SortedList m_list;

		#endregion
	}
	#endregion
}
