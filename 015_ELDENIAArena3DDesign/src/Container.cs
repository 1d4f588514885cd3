using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	public class Container : Component, IContainer
	{
		/// <summary>
		/// Class identifier used both to build this type's property table and as the ClassID. Other
		/// types keep their own prefixes, so changing it affects how objects of this type are
		/// identified.
		/// </summary>
		public const string IdPrefix = "27";
		private readonly static TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}
		
		/// <summary>
		/// The property table is built once per type, on first use, from this type's property
		/// attributes. Every instance then shares it through TypeProperties.
		/// </summary>
		static Container()
		{
			m_TypeProperties = GetTypeProperties(typeof(Container), IdPrefix);	
		}
		
		protected override TypePropertiesArray TypeProperties
		{
			get
			{
				return m_TypeProperties;
			}
		}

		protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

		public override string SubClass
		{
			get
			{
				return "Container";
			}
		}

		/// <summary>
		/// Slots 3 to 6 in Properties belong to this type. The index given in the attribute must
		/// match the index read and written here, or the getter returns another property's value.
		/// </summary>
		[DataProperty(3)]
		public double DistanceRatio
		{
			get
			{
				// The unboxing cast throws if the slot holds anything other than a boxed double.
				return (double)((object[])this.Properties)[3];
			}
			set
			{
				this.SetProperty(3, value);
			}
		}

		[EnumProperty(4)]
		public Orientation Orientation
		{
			get
			{
				return (Orientation)((object[])this.Properties)[4];
			}
			set
			{
				this.SetProperty(4, value);
			}
		}
		
		#region IContainer Members

		/// <summary>
		/// Explicit interface members forward to the typed properties, so IContainer callers see
		/// the same owned panels.
		/// </summary>
		IPanel IContainer.Panel1
		{
			get { return Panel1; }
		}

		IPanel IContainer.Panel2
		{
			get { return Panel2; }
		}
		
		#endregion
		
		#region Property Panel2: Panel [Push, Single]

		/// <summary>
		///  Gets the Panel2 property.
		/// </summary>
		/// <value> The owned object can be cast to the following types: <see cref="Panel" />.</value>
		[ObjectProperty(5, Validate = false)]
		[SingleOwnerProperty]
		[AltType(typeof(Panel))]
		public Panel Panel2
		{
			get
			{
				return (Panel)((object[])this.Properties)[5];
			}
		}

		/// <summary>
		/// Sets the Panel2 property. Also sets the owner of the passed items to this object.
		/// </summary>
		/// <remarks> An error is generated if the array, or any of its items, already has an owner.</remarks>
		public Panel SetPanel2Panel()
		{
			// Any existing Panel2 is removed first, so the old owned graph is gone before the new
			// panel is stored in slot 5. Without this, the old panel would stay owned but no
			// longer be reachable through the property.
			if (this.Panel2 != null)
		    {
		        this.RemovePanel2();
		    }

		    // The new panel is created with an init structure from this object, which makes it an
		    // owned object rather than a free-standing one.
		    Panel tmp = Panel.CreateNew(CreateOwnedObjectInitStructure(), typeof(Panel)) as Panel;

		    // Slot 5 must stay in step with the ObjectProperty(5) attribute on Panel2.
		    this.SetProperty(5, tmp);
		    return tmp;
		}

		/// <summary>
		/// Renders the Panel2 property from the given string of uuencoded XML and attaches it to this object.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		/// <param name="type">The rendering type.</param>
		/// <returns> The owned object can be cast to the following types: <see cref="Panel" />. </returns>
		/// <exception cref="ArgumentNullException"><paramref name="data"/> is null.</exception>
		public Panel RenderPanel2PanelXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Panel)) as Panel;
		}

		/// <summary>
		/// Pastes the given object to the Panel2 property, disposing the root of the current owned object graph.
		/// </summary>
		/// <param name="root">The object to paste.</param>
		/// <param name="type">Specifies the type of paste render to perform on the given object.</param>
		public void PastePanel2(Panel root, RenderType type)
		{
			// The same slot, 5, is passed as both target and source index for the pasted root.
			StreamableObject.PasteRenderedObject(this, 5, root, 5, type);
		}

		/// <summary>
		/// Creates a new instance of the Panel2 property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		public Panel SetPanel2PanelFromXmlTemplate(string data)
		{
			// Without keepIds, the template is instantiated with freshly assigned unique IDs.
			return StreamableObject.CreateFromXmlTemplate<Panel>(data, this, 5, false);
		}

		/// <summary>
		/// Creates a new instance of the Panel2 property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		/// <param name="keepIds"> If keepIds is false then new Unique IDs will be assigned to the newly instantiated objects, otherwise the IDs specified in the template will be used </param>
		public Panel SetPanel2PanelFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Panel>(data, this, 5, keepIds);
		}

		/// <summary>
		/// Removes the Panel2 property and disposes all associated owned objects.
		/// </summary>
		public void RemovePanel2()
		{
		    // Calling this with no panel set does nothing. It is also what SetPanel2Panel relies
		    // on before it replaces the panel.
		    if (this.Panel2 != null)
		    {
		        this.Panel2.Remove();
		    }
		}

		#endregion
		
		#region Property Panel1: Panel [Push, Single]

		/// <summary>
		///  Gets the Panel1 property.
		/// </summary>
		/// <value> The owned object can be cast to the following types: <see cref="Panel" />.</value>
		[ObjectProperty(6, Validate = false)]
		[SingleOwnerProperty]
		[AltType(typeof(Panel))]
		public Panel Panel1
		{
			get
			{
				return (Panel)((object[])this.Properties)[6];
			}
		}

		/// <summary>
		/// Sets the Panel1 property. Also sets the owner of the passed items to this object.
		/// </summary>
		/// <remarks> An error is generated if the array, or any of its items, already has an owner.</remarks>
		public Panel SetPanel1Panel()
		{
			// The same replace-then-create order as Panel2, but against slot 6.
			if (this.Panel1 != null)
		    {
		        this.RemovePanel1();
		    }

		    Panel tmp = Panel.CreateNew(CreateOwnedObjectInitStructure(), typeof(Panel)) as Panel;

		    // Slot 6 must stay in step with the ObjectProperty(6) attribute on Panel1.
		    this.SetProperty(6, tmp);
		    return tmp;
		}

		/// <summary>
		/// Renders the Panel1 property from the given string of uuencoded XML and attaches it to this object.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		/// <param name="type">The rendering type.</param>
		/// <returns> The owned object can be cast to the following types: <see cref="Panel" />. </returns>
		/// <exception cref="ArgumentNullException"><paramref name="data"/> is null.</exception>
		public Panel RenderPanel1PanelXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Panel)) as Panel;
		}

		/// <summary>
		/// Pastes the given object to the Panel1 property, disposing the root of the current owned object graph.
		/// </summary>
		/// <param name="root">The object to paste.</param>
		/// <param name="type">Specifies the type of paste render to perform on the given object.</param>
		public void PastePanel1(Panel root, RenderType type)
		{
			// Slot 6 is used on both sides of the paste; do not swap it with Panel2's slot 5.
			StreamableObject.PasteRenderedObject(this, 6, root, 6, type);
		}

		/// <summary>
		/// Creates a new instance of the Panel1 property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		public Panel SetPanel1PanelFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<Panel>(data, this, 6, false);
		}

		/// <summary>
		/// Creates a new instance of the Panel1 property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		/// <param name="keepIds"> If keepIds is false then new Unique IDs will be assigned to the newly instantiated objects, otherwise the IDs specified in the template will be used </param>
		public Panel SetPanel1PanelFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Panel>(data, this, 6, keepIds);
		}

		/// <summary>
		/// Removes the Panel1 property and disposes all associated owned objects.
		/// </summary>
		public void RemovePanel1()
		{
		    // Calling this with no panel set does nothing.
		    if (this.Panel1 != null)
		    {
		        this.Panel1.Remove();
		    }
		}

		#endregion
		
		#region IContainer Members

		/// <summary>
		/// Returns the same new Panel that the public method creates, seen through the IPanel
		/// interface.
		/// </summary>
		IPanel IContainer.SetPanel1Panel()
		{
			return SetPanel1Panel();
		}

		IPanel IContainer.SetPanel2Panel()
		{
			return SetPanel2Panel();
		}
		
		#endregion
	}
}
