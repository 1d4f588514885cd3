/*
 * Scene node that owns at most one graphic element (a Mesh, Point, Bitmap or Label) in property
 * slot 9, plus a ResourceType enum in slot 8. Each kind has a setter that replaces the current
 * element, a transfer-string renderer, a paste overload and two XML-template creators. All of them
 * target slot 9, so setting one kind discards any other. ToArray wraps the element in a one-item
 * array.
 */
namespace ELDENIA.Arena3D.Design
{
	using System;
	using System.Drawing;
   using ELDENIA.DataStore.Engine;
   using ELDENIA.DataStore.Xml;

	public class StaticGraphicsObject : SceneNode
	{		
		private static TypePropertiesArray m_TypeProperties;
		public static TypePropertiesArray TypePropertiesInfo{get{return m_TypeProperties;}}
		static StaticGraphicsObject()
		{
			// Built once per type under prefix "15" and shared by all instances.
			m_TypeProperties = SerializableObject.GetTypeProperties(typeof(StaticGraphicsObject), IdPrefix);
		}
		protected override TypePropertiesArray TypeProperties{get{return m_TypeProperties;}}
		protected override string ClassID{get{return IdPrefix;}}

		public const string IdPrefix = "15";
		public override string SubClass{get{return "StaticGraphicsObject";}}
		[EnumProperty(8)]
		public ResourceType Type{get{return (ResourceType)Properties[8];}set{SetProperty(8, value);}}
		/// <summary>
		/// Overridden only to add the uniqueness attribute; the value is still stored by the base
		/// class.
		/// </summary>
		[Uniqueness(Scope.Parent, GenerateValue = true)]
		public override string Name{get{return base.Name;}set{base.Name = value;}}
		/// <summary>
		/// The AltType list names the four concrete types slot 9 accepts. The slot has no setter
		/// and changes only through the methods below.
		/// </summary>
		[ObjectProperty(9, Validate = false), AltType(typeof(ELDENIA.Arena3D.Design.Mesh)), AltType(typeof(ELDENIA.Arena3D.Design.Point)), AltType(typeof(ELDENIA.Arena3D.Design.Bitmap)), AltType(typeof(ELDENIA.Arena3D.Design.Label)), SingleOwnerProperty]
		public SceneElement Element{get{return (SceneElement)Properties[9];}}

		#region Element Methods / Properties

		//Mesh...
		public Mesh SetElementMesh(int _Index, ResourceFile _ResourceFile)
		{
			// Removing first keeps the single-owner slot from holding two elements.
			if(Element != null){RemoveElement();}

			Mesh obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Mesh)) as Mesh;
			// If assigning Index or ResourceFile throws, the half-built Mesh is disposed and the
			// exception rethrown. The earlier element was already removed above and is not
			// restored.
			try
			{
				obj.Index = _Index;
				obj.ResourceFile = _ResourceFile;
			}
			catch { obj.Dispose(); throw; }

			// Stored only after initialization succeeds, so slot 9 never receives a half-built
			// object.
			SetProperty(9, obj); return obj;
		}
		/// <summary>
		/// The as-cast gives null if the rendered object is not a Mesh.
		/// </summary>
		public Mesh RenderElementMeshXferString(string data, RenderType type)
		{			return StreamableObject.RenderXferString(data, type, this, typeof(ELDENIA.Arena3D.Design.Mesh)) as Mesh;  }

		/// <summary>
		/// The PasteElement overloads differ only in parameter type; each copies the rendered root
		/// into slot 9.
		/// </summary>
		public void PasteElement(Mesh root, RenderType type)
		{			StreamableObject.PasteRenderedObject(this, 9, root, 9, type);		}

		public Mesh SetElementMeshFromXmlTemplate(string data)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Mesh>(data, this, 9, false);		}
		/// <summary>
		/// keepIds is passed through; the one-argument overload uses false.
		/// </summary>
		public Mesh SetElementMeshFromXmlTemplate(string data, bool keepIds)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Mesh>(data, this, 9, keepIds);		}

		//Point...
		public Point SetElementPoint(int _Index)
		{
			if(Element != null){RemoveElement();}

			Point obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Point)) as Point;
			try
			{
				// On failure the Point is disposed and the exception rethrown, leaving the slot
				// empty.
				obj.Index = _Index;
			}
			catch { obj.Dispose(); throw; }

			SetProperty(9, obj); return obj;
		}
		public Point RenderElementPointXferString(string data, RenderType type)
		{			return StreamableObject.RenderXferString(data, type, this, typeof(ELDENIA.Arena3D.Design.Point)) as Point;  }

		public void PasteElement(Point root, RenderType type)
		{			StreamableObject.PasteRenderedObject(this, 9, root, 9, type);		}

		public Point SetElementPointFromXmlTemplate(string data)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Point>(data, this, 9, false);		}
		public Point SetElementPointFromXmlTemplate(string data, bool keepIds)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Point>(data, this, 9, keepIds);		}

		//Bitmap...
		public Bitmap SetElementBitmap(int _Index, ResourceFile _ResourceFile)
		{
			// Same replace-then-create order as the Mesh setter, with both Index and ResourceFile
			// set inside the guarded block.
			if(Element != null){RemoveElement();}

			Bitmap obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Bitmap)) as Bitmap;
			try
			{
				obj.Index = _Index;
				obj.ResourceFile = _ResourceFile;
			}
			catch { obj.Dispose(); throw; }

			SetProperty(9, obj); return obj;
		}
		public Bitmap RenderElementBitmapXferString(string data, RenderType type)
		{			return StreamableObject.RenderXferString(data, type, this, typeof(ELDENIA.Arena3D.Design.Bitmap)) as Bitmap;  }

		public void PasteElement(Bitmap root, RenderType type)
		{			StreamableObject.PasteRenderedObject(this, 9, root, 9, type);		}

		public Bitmap SetElementBitmapFromXmlTemplate(string data)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Bitmap>(data, this, 9, false);		}
		public Bitmap SetElementBitmapFromXmlTemplate(string data, bool keepIds)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Bitmap>(data, this, 9, keepIds);		}

		//Label...
		public Label SetElementLabel(int _Index)
		{
			// A Label, like a Point, is initialized from an index alone.
			if(Element != null){RemoveElement();}

			Label obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Label)) as Label;
			try
			{
				obj.Index = _Index;
			}
			catch { obj.Dispose(); throw; }

			SetProperty(9, obj); return obj;
		}
		public Label RenderElementLabelXferString(string data, RenderType type)
		{			return StreamableObject.RenderXferString(data, type, this, typeof(ELDENIA.Arena3D.Design.Label)) as Label;  }

		public void PasteElement(Label root, RenderType type)
		{			StreamableObject.PasteRenderedObject(this, 9, root, 9, type);		}

		public Label SetElementLabelFromXmlTemplate(string data)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Label>(data, this, 9, false);		}
		public Label SetElementLabelFromXmlTemplate(string data, bool keepIds)
		{			return StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Label>(data, this, 9, keepIds);		}

		/// <summary>
		/// Does nothing when no element is set.
		/// </summary>
		public void RemoveElement(){if(Element != null){Element.Remove();}}

		/// <summary>
		/// Returns null when there is no element. Otherwise it returns a single-item array holding
		/// the element itself, not the element's own children.
		/// </summary>
		public override ISceneElement[] ToArray()
		{
			if(Element != null) 
				return new ISceneElement[]{Element};
			return null;
		}
		#endregion
   }
}
