using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Description of HoldingArea.
	/// </summary>
	public abstract class HoldingArea : SimSceneNode
	{

		#region Private Constructor

		#endregion

		#region Private Methods

		#endregion

		#region Public Methods

		#region "-- protected --"

		/// <summary>
		/// Enables lazy loading of the type definition
		/// </summary>
		private static TypePropertiesArray m_TypeProperties;
		
		/// <summary>
		/// Returns the schema definition for the base class
		/// </summary>
		public static TypePropertiesArray TypePropertiesInfo 
		{ 
			// Lazy schema with no prefix, the same pattern as the other abstract bases.
			get{if(m_TypeProperties==null){m_TypeProperties = SerializableObject.GetTypeProperties(typeof(HoldingArea), null);} return m_TypeProperties;} 
		}

		#endregion

		#region "-- public --"


		/// <summary>
		/// HoldingArea SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public override System.String SubClass
		{
			get{ return "HoldingArea" ;}
		}
		

		#endregion

		#endregion

		#region Properties

		// Calulated

		#region Data Members
		/// <summary>
		/// The entity color indicating the number of entities of the type inside 
		/// of this holding area. Entities will have the color of this holding 
		/// area (set to the most occupied one if this entity is within multiple 
		/// holding areas) if the entity type has the "Color By Holding Area"
		/// parameter true and if no animation of the automatic "Color/Color Index" 
		/// has been defined for the type of this entity.
		/// </summary>
		///<remarks>
		/// The Lower Byte Value is the Green Component; Middle Byte Value is the Blue Component;
		/// The Upper Byte Value is the Red Component
		/// </remarks>
        [DataProperty(9)]
        public virtual System.Int32 Color
        {
			// The value is stored as a single packed Int32 holding the colour components as
			// described above, and no conversion is done here.
			get{ return (System.Int32)this.Properties[9];}
			set{ SetProperty(9, value); }
        }
        
		/// <summary>
		/// Indicates whether the entity should rotate in travel direction when 
		/// its holding area index is increased or decreased.  This will cause
		/// the system to calculate the rotation value.
		/// </summary>
        [DataProperty(10)]
        public System.Boolean Rotate
        {
			get{ return (System.Boolean)this.Properties[10];}
			set{ SetProperty(10, value); }
        }
        
		/// <summary>
		/// Indicates whether the system should automatically offset the 
		/// entity when they visit the same point multiple times.
		/// </summary>
        [DataProperty(11)]
        public System.Boolean Shift
        {
			get{ return (System.Boolean)this.Properties[11];}
			set{ SetProperty(11, value); }
        }
        
        [ObjectProperty(12)]
        public ELDENIA.Arena3D.Design.HoldingAreaPoints Points
        {
			get{ return (ELDENIA.Arena3D.Design.HoldingAreaPoints)this.Properties[12];}
        }
        
        /// <summary>
        /// Validate=false excludes this owned point from the validation pass.
        /// </summary>
        [ObjectProperty(13, Validate=false)]
        [SingleOwnerProperty]
        [AltType(typeof(Point))]
        public ELDENIA.Arena3D.Design.Point Line
        {
			get{ return (ELDENIA.Arena3D.Design.Point)this.Properties[13];}
        }
        public Point SetLinePoint(int _Index)
        {
            // Any existing line point is removed before the new one is created, so the old point
            // is gone for good even if setting the index then fails.
            if (null != this.Line)
                this.RemoveLine();
            Point newitem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Point)) as Point;
            try
			{
				// The index is set before the point is attached, so a rejected value leaves slot
				// 13 empty rather than holding a half-built point.
				newitem.Index = _Index;
			}
			catch
			{
				// Disposes the point, which was never attached, and rethrows the original
				// exception.
				newitem.Dispose();
				throw;
			}
            this.SetProperty(13, newitem);
            return newitem;
        }

        /// <summary>
        /// Returns a new instance of an object, initialized with the specified 
        /// data.
		/// </summary>
		/// <param name="data">Serialized representation of Point</param>
		/// <param name="type">Property on data to initialize value of the new object to</param>
        /// <returns>New Point instance</returns>
        public Point RenderLinePointXferString(string data, RenderType type)
        {
			return ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(Point)) as Point;
        }
        
        /// <summary>
        /// Sets the value of the owned object to the Point specified in the argument.
		/// </summary>
		/// <param name="root">Point to initialize value of the new object to</param>
		/// <param name="type">A RenderType to use</param>
        public void PasteLine(Point root, RenderType type)
        {
			// Source and target both use slot 13, the Line property.
			ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(this, 13, root, 13, type);
        }

        /// <summary>
        /// Sets the value of the owned object to the Point as defined in 
        /// the specified xml template, returning the object created.
		/// </summary>
		/// <param name="data">String Containing Xml Template</param>
        /// <returns>Dynamically created Point</returns>
        public Point SetLinePointFromXmlTemplate(string data)
        {
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Point>(data, this, 13, false);
        }
        /// <summary>
        /// Sets the value of the owned object to the Point as defined in 
        /// the specified xml template, returning the object created.
		/// </summary>
		/// <param name="data">String Containing Xml Template</param>
        /// <param name="keepIds">Whether to keep the ids specified in the Xml Template</param>
        /// <returns>Dynamically created Point</returns>
        public Point SetLinePointFromXmlTemplate(string data, bool keepIds)
        {
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Point>(data, this, 13, keepIds);
        }
		
		/// <summary>
		/// Removes Owned Point.  Destructively Removes 
		/// all data structures related to it from the model, 
		/// as well.
		/// </summary>
        public void RemoveLine()
        {
            if (null != this.Line)
                this.Line.Remove();
        }
        
		#endregion

        #endregion
		/// <summary>
		/// Returns an array of scene elements that comprise the node.
		/// </summary>
		/// <returns>An array of ISceneElement</returns>
        public override ISceneElement[] ToArray()
        {
            // A single line point takes precedence, and the point list is used only when there is
            // no line.
            if (null != this.Line)
                return new ISceneElement[] { this.Line };

            // Assumes Points is always present; if the owned collection were missing this would
            // throw.
            return this.Points.ToArray();
        }
    }
}
