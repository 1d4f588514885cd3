using System;
using ELDENIA.ADK.UI.Services;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Base of the business objects: the application-side object around a data object. It gives
	/// the data object's ID and name, its status and its property editor (the property wrapper
	/// registered for the data class).
	/// </summary>
	public abstract class BCBase
	{
		/// <summary>
		/// The status bits by their short names.
		/// </summary>
		public static class BCStates
		{
			public const BusinessClassStatus Dirty = BusinessClassStatus.Dirty;
		}

		private const BusinessClassStatus NOT_VALID = BusinessClassStatus.Deleted | BusinessClassStatus.Invalid | BusinessClassStatus.Removed
			| BusinessClassStatus.DataRemoved | BusinessClassStatus.NotFound | BusinessClassStatus.Borken;

		private object m_data;
		private string m_id;
		private BusinessClassStatus m_status = BusinessClassStatus.Normal;

		protected BCBase(object data)
		{
			m_data = data;
			// Kept for the notice of a removal, sent once the data object is gone.
			m_dataID = data is DataObject ? ((DataObject)data).ID : null;
		}
		private string m_dataID;

		/// <summary>
		/// The data object as a document member (null when it is none).
		/// </summary>
		public IMember Data
		{
			get { return m_data as IMember; }
		}

		/// <summary>
		/// The data object itself.
		/// </summary>
		public object UnderlyingData
		{
			get { return m_data; }
		}

		/// <summary>
		/// The ID of the business object: the ID of its data object unless InitBCBaseID gives one.
		/// </summary>
		public string ID
		{
			get
			{
				if (m_id == null)
					m_id = InitBCBaseID();
				return m_id;
			}
		}

		protected virtual string InitBCBaseID()
		{
			return m_dataID ?? (Data != null ? Data.ID : null);
		}

		public virtual string Name
		{
			get { return Data != null ? Data.Name : (m_data != null ? m_data.ToString() : ""); }
			set
			{
				if (Data != null)
					Data.Name = value;
			}
		}

		public BusinessClassStatus Status
		{
			get
			{
				IDataDisposable dd = m_data as IDataDisposable;
				return dd != null && dd.IsDisposed ? m_status | BusinessClassStatus.Invalid : m_status;
			}
			set { m_status = value; }
		}

		/// <summary>
		/// False once the object is deleted or its data object is gone.
		/// </summary>
		public bool IsStatusValid
		{
			get { return (Status & NOT_VALID) == 0; }
		}

		/// <summary>
		/// The object shown in the Properties window.
		/// </summary>
		public virtual IPropertyEditor PropertyEditor
		{
			get { return CDataAccessServiceProvider.Instance.CreatePropertyEditor(this); }
		}

		/// <summary>
		/// Called when a property of the object has changed.
		/// </summary>
		public virtual void OnPropertyChanged(string propertyName)
		{
		}

		/// <summary>
		/// The edit mode of this object in a document of the given edit mode.
		/// </summary>
		public virtual EditMode GetEditMode(EditMode documentEditMode)
		{
			return documentEditMode;
		}

		public virtual void Dispose()
		{
		}

		public override string ToString()
		{
			return Name;
		}
	}
}
