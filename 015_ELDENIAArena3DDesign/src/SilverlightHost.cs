/*
 * Supplies two helpers and a typed collection. CustomDoubleConverter turns values into text with a
 * format taken from a CustomFormatAttribute on the described property. ResourceFileDependencies
 * wraps m_list as a ResourceFile collection. It finds items by position, ID or name, creates named
 * items, reorders them, and hands rendering, pasting and XML-template creation to
 * StreamableObject.
 */
using System;
using System.Globalization;
using System.Collections;
using System.Collections.Generic; 
using ELDENIA.DataStore.Engine;

using DBO = ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design {

	public class CustomDoubleConverter : System.ComponentModel.DoubleConverter {
		/// <summary>
		/// Example: a property marked CustomFormat("F2") yields "{0:F2}", so 1.5 becomes "1.50"; a
		/// null context or no attribute gives the plain "{0}".
		/// </summary>
		protected virtual string GetFormatString(System.ComponentModel.ITypeDescriptorContext context)
		{
			if (null != context) {
				CustomFormatAttribute attr = (CustomFormatAttribute)context.PropertyDescriptor.Attributes[typeof(CustomFormatAttribute)];
				if (null != attr) {
					return "{0:" + attr.Format + "}";
				}
			}
			return "{0}";
		}
		public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType)
		{
			if (destinationType == typeof(string)) {
				// string.Format here uses the current thread culture; the culture argument only
				// reaches the base conversion for other destination types.
				return string.Format(GetFormatString(context), value);
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}


	public class CustomFormatAttribute : System.Attribute {
		private readonly string m_format;
		public CustomFormatAttribute(string format) {
			m_format = format;
		}
		public string Format { get { return m_format; } }
	}




	[ArrayItemType(typeof(ResourceFile))]
	public class ResourceFileDependencies	 : DataObjectCollection {
		/// <summary>
		/// Static, so the item types are shared by every collection of this class, and the setter
		/// changes them for all.
		/// </summary>
		private static Type[] m_itemTypes;
		protected override Type[] ItemTypes {
			get { return m_itemTypes; }
			set { m_itemTypes = value; }
		}

		public ResourceFile this [int index] {
			get { return this.m_list[index] as ResourceFile; }
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public ResourceFile this[string id]
		{
			get
			{
				// Linear scan that returns the first item whose ID matches exactly with ==, or
				// null when none does.
				foreach (ResourceFile item in m_list)
				{
					if (item.ID == id)
					{
						return item;
					}
				}
				return null;
			}
		}

		public ResourceFile GetByName(string Name) {
			// Names are compared with the engine's default comparer instead of ==; the first match
			// wins.
			System.Collections.IComparer c = ELDENIA.DataStore.Engine.Comparer.DefaultComparer;
			foreach (ResourceFile item in m_list) {
				if (c.Compare(item.Name, Name) == 0) { 
					return item; 
				} 
			}
			return null;
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public ResourceFile Add(string _Name, ELDENIA.Arena3D.Design.ResourceType _Type)
		{
			ResourceFile obj;
			object o2 = DBO.Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(ResourceFile));
			obj = o2 as ResourceFile;
			// If setting Name or Type throws, the new object is disposed before the rethrow and is
			// never added to the list.
			try {
			obj.Name = _Name;
			obj.Type = _Type;
			} catch { obj.Dispose(); throw; }
			AddObject(obj);
			return obj;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public ResourceFile InsertAt(int index, string _Name, ELDENIA.Arena3D.Design.ResourceType _Type)
		{
			ResourceFile obj;
			object o2 = DBO.Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(ResourceFile));
			obj = o2 as ResourceFile;
			try {
			obj.Name = _Name;
			obj.Type = _Type;
			} catch { obj.Dispose(); throw; }
			InsertObject(index, obj);
			return obj;
		}

		/// <summary>
		/// Returns false if obj is not in the list or index is past the last position. With Count
		/// 3, index 2 is accepted and index 3 is rejected. [A,B,C] with Move(0, C) becomes [C,A,B],
		/// because the object is removed before it is inserted.
		/// </summary>
		public bool Move(int index, ResourceFile obj) {
			if (!m_list.Contains(obj)) { return false; }
			if (m_list.Count >= (index + 1)) {
				m_list.Remove(obj);
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}

		public ResourceFile[] ToArray() {
			return base.ToArray<ResourceFile>();
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public ResourceFile RenderXferString(string data, DBO.RenderType type)
		{
			return DBO.StreamableObject.RenderXferString(data, type, this, typeof(ResourceFile)) as ResourceFile;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(ResourceFile root, DBO.RenderType type)
		{
			DBO.StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		/// <summary>
		/// Uses keepIds false; the overload below lets the caller choose.
		/// </summary>
		public ResourceFile AddFromXmlTemplate(string data) {
			return DBO.StreamableObject.CreateFromXmlTemplate<ResourceFile>(data, this, -1, false);
		}

		public ResourceFile AddFromXmlTemplate(string data, bool keepIds) {
			return DBO.StreamableObject.CreateFromXmlTemplate<ResourceFile>(data, this, -1, keepIds);
		}
	}
}
