//********************************************************************
// SerializableObject is the base class for all serializable/deserializable objects
// in object data DOM.
//********************************************************************

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Serialization;
using System.Reflection;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.DataStore.Engine
{
	[ComVisible(false)]
	public abstract class SerializableObject : Serializable, ISerializableObject, ISearchable
	{
		#region TypeInformation
		/// <summary>
		/// Processes DataPropertyAttributes of DataObject descendant class and returns TypePropertiesArray.
		/// </summary>
		/// <param name="objType">DataObject descendant type.</param>
		/// <param name="classID">Object class ID.</param>
		/// <returns>Type properties array.</returns>
		protected static TypePropertiesArray GetTypeProperties(Type objType, string classID)
		{
			// Properties are collected keyed by their declared Index, so the resulting array is
			// ordered by index rather than by reflection order.
			int maxIndex   = 0;
			SortedList propertyList = new SortedList(NumericComparer.Default);

			foreach(PropertyInfo pInfo in objType.GetProperties(BindingFlags.Public | BindingFlags.Instance))
			{
				DataPropertyAttribute dpa = Attribute.GetCustomAttribute(pInfo,typeof(DataPropertyAttribute),true) as DataPropertyAttribute;

				// Properties marked XmlIgnore or lacking a DataPropertyAttribute take no slot in
				// the type's property array.
				if(pInfo.IsDefined(typeof(XmlIgnoreAttribute),false)||(dpa==null)) continue;
				
				DataProperty dProperty = CreateDataProperty(dpa,pInfo);
				maxIndex = Math.Max(maxIndex,dProperty.Index);
				// SortedList.Add throws when two properties declare the same Index, so duplicate
				// indexes fail here before the continuity check.
				propertyList.Add(dProperty.Index,dProperty);
			}
			
			// Indexes must be exactly 0..maxIndex with no gaps: with indexes 0, 1 and 3 the count
			// is 3 but maxIndex+1 is 4, so this throws. With no data properties at all the count
			// is 0 against 1, so it throws as well.
			if(propertyList.Count!=maxIndex+1)
				throw new Exception(objType.Name+" object TypeProperties array indexes are not continuous!");

			// Because indexes are continuous and sorted, position i in this array holds the
			// property whose Index is i, which is what TypeProperties[index] lookups rely on.
			DataProperty[] datProps = new DataProperty[propertyList.Count];
			propertyList.Values.CopyTo(datProps,0);	
			return new TypePropertiesArray(objType,classID,datProps);
		}

		/// <summary>
		/// Creates DataProperty from DataPropertyAttribute and associated PropertyInfo
		/// </summary>
		/// <param name="dpa">Source property DataPropertyAttribute.</param>
		/// <param name="pInfo">Source Property information.</param>
		/// <returns>Created DataProperty.</returns>
		protected static DataProperty CreateDataProperty(DataPropertyAttribute dpa, PropertyInfo pInfo)
		{
			DefaultValueAttribute dva = Attribute.GetCustomAttribute(pInfo,typeof(DefaultValueAttribute)) as DefaultValueAttribute;
			object defaultValue = dva!=null?dva.DefaultValue:null;

			// The special attributes are tested in a fixed order and the first match wins. A
			// property carrying several of them becomes only the first kind listed.
			DataProperty dProperty = null;

			//Special properties...
			if(Attribute.IsDefined(pInfo,typeof(NoClonePropertyAttribute)))
			{	
				dProperty = new NonCloneableProperty(dpa.Index,dpa.PropertyName,dpa.Type,pInfo,dpa.Validate,defaultValue);
			}
			else if(Attribute.IsDefined(pInfo,typeof(IndexerPropertyAttribute)))
			{
				dProperty = new IndexerProperty(dpa.PropertyName,pInfo);
			}
			else if(Attribute.IsDefined(pInfo,typeof(ClassIndexPropertyAttribute)))
			{
				dProperty = new ClassIndexProperty(dpa.Index,dpa.PropertyName,pInfo);
			}
			else if(Attribute.IsDefined(pInfo,typeof(ReferencePropertyAttribute)))
			{
				// The reference property receives the inverse of the Validate flag.
				dProperty = new ReferenceProperty(dpa.Index,dpa.PropertyName,pInfo,!dpa.Validate);
			}
			else if(Attribute.IsDefined(pInfo,typeof(ExternalPropertyAttribute)))
			{
				dProperty = new ExternalProperty(dpa.Index,dpa.PropertyName,pInfo);
			}
			else
			{
				//Regular properties...
				CDATAAttribute  cdata    = Attribute.GetCustomAttribute(pInfo,typeof(CDATAAttribute))    as CDATAAttribute;
				XmlAttribute    xmlData  = Attribute.GetCustomAttribute(pInfo,typeof(XmlAttribute))     as XmlAttribute;
				UniquenessAttribute ua   = Attribute.GetCustomAttribute(pInfo,typeof(UniquenessAttribute)) as UniquenessAttribute;
					
				bool xml = xmlData!=null;
				bool cData    = cdata!=null;
				Scope uniquenessScope = Scope.None;
				bool canBeEmpty = true;
				bool generateValue = false;

				// Without a UniquenessAttribute the property has no uniqueness scope, may be
				// empty, and never has a value generated.
				if(ua!=null)
				{
					uniquenessScope = ua.Uniqueness;
					canBeEmpty      = ua.CanBeEmpty;
                    generateValue   = ua.GenerateValue;
				}

                dProperty = new DataProperty(dpa.Index, dpa.PropertyName,dpa.PropertyAlias, dpa.Type, pInfo, uniquenessScope, dpa.Validate,canBeEmpty,generateValue ,defaultValue,cData,xml);
			}
	
			//Apply alternative class information (ie. interfaces)
			if(Attribute.IsDefined(pInfo,typeof(AltTypeAttribute)))
			{
				AltTypeAttribute[] altTypes = Attribute.GetCustomAttributes(pInfo,typeof(AltTypeAttribute)) as AltTypeAttribute[];

				foreach(AltTypeAttribute atAttr in altTypes)
					dProperty.AltInfos.Add(new AltPropertyInfo(atAttr.Type));

				// The alternative types are sorted so lookups such as GetTypeByName see a stable
				// order, whatever order the attributes were declared in.
				dProperty.AltInfos.Sort();
			}

			return dProperty;
		}
		#endregion

		#region Properties
		private object[] m_properties;

		protected abstract string ClassID
		{
			get;
		}

		protected abstract TypePropertiesArray TypeProperties
		{
			get;
		}
		#endregion

		#region Constructors
		protected SerializableObject()  
		{
			// This is a virtual call from a base constructor, so overrides run before the derived
			// constructor body. TypeProperties must therefore be available without any
			// derived-instance state.
			InitializeProperties();
		}
		#endregion

		#region Disposal
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				Properties = null;
			}
			base.Dispose (disposing);
		}
		#endregion

		#region Search implementation
		/// <summary>
		/// Enumerator of object's properties.
		/// </summary>
		protected virtual object[] Properties
		{
			get { return m_properties; }
			set { m_properties = value; }
		}

		TypePropertiesArray ISerializableObject.TypeProperties
		{
			get { return TypeProperties; }
		}

		object[] ISerializableObject.Properties
		{
			get { return Properties; }
		}

		protected virtual void InitializeProperties()
		{
			// There is one slot per described property, and slot i corresponds to
			// TypeProperties[i].
			Properties = new object[TypeProperties.Length];
		}
		
		void ISerializableObject.SetProperty(int index, object value)
		{
				SetProperty(index,value);
		}

		protected virtual void SetProperty(int index, object value)
		{
			// An empty value is never stored as given. It becomes the declared default, or is
			// rejected when the property may not be empty.
			if(Convertible.IsEmpty(value))
			{
				DataProperty dProperty = TypeProperties[index];
				if(dProperty.CanBeEmpty)
				{
					//IMPORTANT: Replace value with default value...
					Properties[index] = dProperty.DefaultValue;
				}
				else
				{
					throw new Exception("Property '"+this.GetType().Name+"."+dProperty.Name+"' cannot be empty.");
				}
			}
			else
			{
				Properties[index] = value;
			}
		}

		protected void ValidatePrimitiveProperty(DataProperty property)
		{   
			Properties[property.Index] = property.DefaultValue;
		} 
			
		protected void ValidateObjectProperty(DataProperty property, InitStructure initStructure)
		{
			if(property.Validate)
				Properties[property.Index] = Serializable.CreateNew(initStructure,property.Info.PropertyType);
		}

		protected void ValidateArrayProperty(DataProperty property)
		{
			Properties[property.Index] = Array.CreateInstance(property.Info.PropertyType.GetElementType(),0);
		}
	
		protected virtual void ValidateDataProperty(DataProperty property)
		{
			// Only slots still null are filled, so values already set or deserialized are kept.
			if(Properties[property.Index]==null)
			{
				switch(property.Type)
				{
				    case DataPropertyType.Primitive:
                    case DataPropertyType.Enum:
                    case DataPropertyType.Header:
                        ValidatePrimitiveProperty(property);
				        break;

				    case DataPropertyType.Object:
				        // A new child object is created with this object's root and this object as
				        // owner.
				        ValidateObjectProperty(property, new InitStructure(ObjectRoot,this));
				        break;

				    case DataPropertyType.Array:
				        ValidateArrayProperty(property);
				        break;
				}			
			}
		}

		/// <summary>
		/// Validate - called when Serializable is not deserializing...
		/// </summary>
		protected override void Validate()
		{
			if(TypeProperties!=null && Properties!=null)
			{
				// This walks the slots of this instance and assumes their count equals the number
				// of described properties.
				for(int i=0;i<Properties.Length;i++)
				{
					ValidateDataProperty(TypeProperties[i]);
				}
			}
		}
		#endregion

		#region Serialization
        /// <summary>
        /// Serizalize a Xml property
        /// </summary>
        /// <param name="writer">XML writer to which the property is serialized</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to serialize</param>
        /// <param name="serializationMask"></param>
		protected void SerializeXmlProperty(XmlWriter writer, DataProperty dProperty,int serializationMask)
		{
			string data = Properties[dProperty.Index] as string;
			// Null and empty strings write no element at all. When read back, the slot keeps its
			// default.
			if (!String.IsNullOrEmpty(data))
			{
				writer.WriteStartElement(dProperty.Name);
					XmlTextReader xmlReader = new XmlTextReader(new System.IO.StringReader(data));
					
					//IMPORTANT: If not present it causes format changes when
					//reading-and-saving whole DS (lose of line breaks and tabs).
					//Probably a better way of doing this...
					xmlReader.WhitespaceHandling = WhitespaceHandling.None;
					
					// The stored string is copied into the output as parsed XML nodes rather than
					// escaped text, so it must be well-formed XML.
					writer.WriteNode(xmlReader,false);
					xmlReader.Close();

				writer.WriteEndElement();
			}
		}
        /// <summary>
        /// Serialize a CDATA property
        /// </summary>
        /// <param name="writer">XML writer to which the property is serialized</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to serialize</param>
        /// <param name="serializationMask"></param>
		protected void SerializeCDATAProperty(XmlWriter writer, DataProperty dProperty,int serializationMask)
		{
			string data = Properties[dProperty.Index] as string;
			if(!String.IsNullOrEmpty(data))
			{	
				writer.WriteStartElement(dProperty.Name);
					writer.WriteCData(data);
				writer.WriteEndElement();
			}
		}
        /// <summary>
        /// Serialize a primitive property
        /// </summary>
        /// <param name="writer">XML writer to which the property is serialized</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to serialize</param>
        /// <param name="serializationMask"></param>
		protected void SerializePrimitiveProperty(XmlWriter writer, DataProperty dProperty,int serializationMask)
		{
			// A value whose ToString is empty is treated like null and omitted from the output.
			if(Properties[dProperty.Index]!=null && Properties[dProperty.Index].ToString() != string.Empty)
			{
				writer.WriteStartElement(dProperty.Name);
					// The value must implement IConvertible and is formatted with the shared
					// culture, so it parses back the same way on read.
					writer.WriteString(((IConvertible)Properties[dProperty.Index]).ToString(Convertible.UsedCulture));
				writer.WriteEndElement();
			}
		}
        /// <summary>
        /// Serialize an Object property
        /// </summary>
        /// <param name="writer">XML writer to which the property is serialized</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to serialize</param>
        /// <param name="serializationMask"></param>
		protected void SerializeObjectProperty(XmlWriter writer, DataProperty dProperty,int serializationMask)
		{
			if(Properties[dProperty.Index]!=null && Properties[dProperty.Index].ToString() != string.Empty)
			{
				writer.WriteStartElement(dProperty.Name);

				// With more than one possible type, an extra wrapper element named after the
				// runtime type records which type was written. Deserialization reads that name to
				// choose the type.
				if(dProperty.AltInfos.Count>1)
					writer.WriteStartElement(Properties[dProperty.Index].GetType().Name);

				((IXmlSerializable)Properties[dProperty.Index]).WriteXml(writer,serializationMask);

				if(dProperty.AltInfos.Count>1)
					writer.WriteEndElement();

				writer.WriteEndElement();
			}
		}
        /// <summary>
        /// Serialize an array of objects
        /// </summary>
        /// <param name="writer">XML writer to which the array of objects is serialized</param>
        /// <param name="dProperty">the DataProperty object containing information about the objects to serialize</param>
        /// <param name="serializationMask"></param>
		protected void SerializeArrayProperty(XmlWriter writer, DataProperty dProperty,int serializationMask)
		{
			if(Properties[dProperty.Index]!=null && Properties[dProperty.Index].ToString() != string.Empty)	
			{	
				writer.WriteStartElement(dProperty.Name);

					PrimitivesArray primArr = PrimitivesArray.FromArray((Array) Properties[dProperty.Index]);
					((IXmlSerializable)primArr).WriteXml(writer,serializationMask);

				writer.WriteEndElement();
			}
		}
        /// <summary>
        /// serializes a single property, decides which serialization method to call depending on the type of the property
        /// </summary>
        /// <param name="writer">XML writer to which the property is serialized</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to serialize</param>
        /// <param name="serializationMask"></param>
		protected virtual void SerializeDataProperty(XmlWriter writer, DataProperty dProperty,int serializationMask)
		{	  
			switch (dProperty.Type)
			{
				case DataPropertyType.Primitive:
				case DataPropertyType.Header:
				    // Bit 4 of the mask additionally copies header values to the root serializer
				    // under the property alias. A null header
				    // value is not copied.
				    if (dProperty.Type == DataPropertyType.Header && (serializationMask & 4) > 0 && Properties[dProperty.Index] != null)
				    {
				        RootSerializer.SetHeaderPropertyValue(dProperty.Alias, Properties[dProperty.Index].ToString());
				    }

				    if (dProperty.XML)
				    {
				        SerializeXmlProperty(writer, dProperty,serializationMask);
				    }
				    else if (dProperty.CDATA)
				    {
				        SerializeCDATAProperty(writer, dProperty,serializationMask);
				    }
				    else
				    {
				        SerializePrimitiveProperty(writer, dProperty,serializationMask);
				    }
				    break;

			    // Enums are always written as plain text, even if marked XML or CDATA.
			    case DataPropertyType.Enum:
				    SerializePrimitiveProperty(writer,dProperty,serializationMask);
				    break;

				case DataPropertyType.Object:
				    SerializeObjectProperty(writer,dProperty,serializationMask);
				    break;

				case DataPropertyType.Array:
				    SerializeArrayProperty(writer,dProperty,serializationMask);
				    break;
			}
		}

		/// <summary>
		/// Serialize - object serialization
		/// </summary>
		/// <param name="writer">XmlWriter to write into.</param>
        /// <param name="serializationMask">Object serialization mask</param>
		protected override void Serialize(XmlWriter writer, int serializationMask)
		{
			for(int i=0;i<Properties.Length;i++)
			{
				DataProperty dProperty = TypeProperties[i];
				// A property is written only when its own mask shares at least one bit with the
				// requested mask.
				if((serializationMask&dProperty.SerializationMask)>0)
					SerializeDataProperty(writer, dProperty, serializationMask);
			}
		}
		#endregion

		#region Deserialization
		/// <summary>
		/// Deserialize a Xml property
		/// </summary>
		/// <param name="reader">Xml reader to read data from</param>
		/// <param name="dProperty">Deserialized property character data.</param>
		protected void DeserializeXmlProperty(XmlReader reader, DataProperty dProperty)
		{
			string data = null;
			// An empty element leaves data null, so the slot keeps its current value and only the
			// warning applies.
			if(!reader.IsEmptyElement)
			{
				reader.ReadStartElement();
				// ReadOuterXml takes the inner content as XML text. This mirrors how
				// SerializeXmlProperty writes it.
				data = reader.ReadOuterXml();
			}

			if (!string.IsNullOrEmpty(data))
			{
				Properties[dProperty.Index] = Convertible.ChangeType(data,dProperty.Info.PropertyType);
			}
			else
			{	
				if(!dProperty.CanBeEmpty)
					RootSerializer.PerformNotify(this,new NotifyEventArgs(NotifyTypeEnum.Warning,"Property='"+this.GetType().Name+"."+dProperty.Name+"' cannot be null."));
			}
		}
		/// <summary>
		/// Deserialize a primitive property
		/// </summary>
		/// <param name="reader">Xml reader to read data from</param>
		/// <param name="dProperty">Deserialized property character data.</param>
		protected void DeserializePrimitiveProperty(XmlReader reader, DataProperty dProperty)
		{
			string data = reader.ReadString();
			if(data!=null && data != String.Empty)
			{
				Properties[dProperty.Index] = Convertible.ChangeType(data,dProperty.Info.PropertyType);
			}
			else
			{
				if(!dProperty.CanBeEmpty)
					RootSerializer.PerformNotify(this,new NotifyEventArgs(NotifyTypeEnum.Warning,"Property='"+this.GetType().Name+"."+dProperty.Name+"' cannot be null."));
			}
		}
		/// <summary>
		/// Deserialize an Enum property
		/// </summary>
		/// <param name="reader">Xml reader to read data from</param>
		/// <param name="dProperty">Deserialized property character data.</param>
		protected void DeserializeEnumProperty(XmlReader reader, DataProperty dProperty)
		{
			string data = reader.ReadString();
			if(data != null && data != String.Empty)
			{
				Properties[dProperty.Index] = Enum.Parse(dProperty.Info.PropertyType,data);
			}
			else
			{
				// An empty enum always warns, even when the property may be empty.
				RootSerializer.PerformNotify(this,new NotifyEventArgs(NotifyTypeEnum.Warning,"Property='"+this.GetType().Name+"."+dProperty.Name+"' cannot be null."));
			}
		}
		/// <summary>
		/// Deserialize an object 
		/// </summary>
        /// <param name="reader">XML reader to read data from</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to deserialize</param>
        /// <param name="initStructure"></param>
		protected void DeserializeObjectProperty(XmlReader reader, DataProperty dProperty, InitStructure initStructure)
		{
			if(!reader.IsEmptyElement)
			{
                if(dProperty.AltInfos.Count>1)
					reader.ReadStartElement();

				Properties[dProperty.Index] = Serializable.Create(initStructure,dProperty.GetTypeByName(reader.Name),reader);

				if(dProperty.AltInfos.Count>1)
					reader.ReadEndElement();
			}
			else
			{
				if(!dProperty.CanBeEmpty)
					RootSerializer.PerformNotify(this,new NotifyEventArgs(NotifyTypeEnum.Warning,"Property='"+this.GetType().Name+"."+dProperty.Name+"' cannot be null."));
			}
		}
		/// <summary>
		/// Deserialize array of objects
		/// </summary>
		/// <param name="reader">XML reader to read data from</param>
		/// <param name="dProperty">the DataProperty object containing information about the property to deserialize</param>
		protected void DeserializeArrayProperty(XmlReader reader, DataProperty dProperty)
		{
			PrimitivesArray primArr = new PrimitivesArray(dProperty.Info.PropertyType.GetElementType());
			((IXmlSerializable)primArr).ReadXml(reader);
			Properties[dProperty.Index] = primArr.ToArray();

		}
		/// <summary>
		/// Deserializes a single property, decides which deserialization method to call
		/// depending on the type of the property
		/// </summary>
		/// <param name="reader">XML reader to read data from</param>
        /// <param name="dProperty">the DataProperty object containing information about the property to deserialize</param>
        /// <returns>Deserialisation successful</returns>
		protected virtual bool DeserializeDataProperty(XmlReader reader, DataProperty dProperty)
		{
			switch (dProperty.Type)
			{
				case DataPropertyType.Primitive:
                case DataPropertyType.Header:
				    if (dProperty.XML)
				    {
				        DeserializeXmlProperty(reader, dProperty);
				    }
				    else
				    {
				        DeserializePrimitiveProperty(reader, dProperty);
				    }
				    break;

				case DataPropertyType.Enum:
					DeserializeEnumProperty(reader, dProperty);
					break;

			    case DataPropertyType.Object:
				    DeserializeObjectProperty(reader, dProperty,new InitStructure(this.ObjectRoot,this));
				    break;

				case DataPropertyType.Array:
					DeserializeArrayProperty(reader, dProperty);
					break;
			}
			// This always reports success, so the caller advances the reader with Read rather than
			// Skip.
			return true;
		} 

		/// <summary>
		/// Deserialize - object deserialization
		/// </summary>
		/// <param name="reader">XmlReader to read from.</param>
		protected override void Deserialize(XmlReader reader)
		{
			if(!reader.IsEmptyElement)
			{
				string root = reader.Name;
				reader.Read();
				
				while(!reader.EOF)
				{	
					switch(reader.NodeType)
					{
						case XmlNodeType.Element:
						{
							// Unknown elements get index -1 and are skipped along with their whole
							// subtree.
							int indx = this.TypeProperties.GetIndex(reader.Name);

                            if (indx > -1 && DeserializeDataProperty(reader, TypeProperties[indx]))
							{
								reader.Read();
							}
							else
							{
								reader.Skip();
							}
							break;
						}
						case XmlNodeType.EndElement :
						{
							// Only the end tag carrying this object's own element name ends the
							// loop. Other end tags are consumed.
							if(reader.Name == root)
								return;
							else
								reader.Read();
							break;
						}
						default:
						    // Any other node type, such as text or a comment between property
						    // elements, aborts deserialization.
						    throw new Exception("Something was not deserialized correctly! Check deserialization procedure.");
				    }
				}
			}
		}
		#endregion

		#region Search
		public ObjectPropertyInfo[] Search(SearchComparer comparer, bool returnFirst)
        {
            List<ObjectPropertyInfo> items = new List<ObjectPropertyInfo>();
            for (int j = 0; j < Properties.Length; j++)
            {
                // Returns every slot the comparer accepts, or only the first one when returnFirst
                // is set. When none match the array is empty.
                if (comparer(Properties[j]))
                {
                    items.Add(new ObjectPropertyInfo(this, j));
                    if (returnFirst)
                        break;
                }
            }
            return items.ToArray();
		}
		#endregion
	}
}
