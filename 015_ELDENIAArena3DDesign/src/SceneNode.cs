using System;
using System.Drawing.Drawing2D;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;

using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// A design data object that participates in a scene graph hierarchy of 
	/// nodes that extend a scene geometry.
	/// </summary>
	/// <remarks>
	/// SceneNode defines properties used for setting a node various
	/// properties including name, locked state, translation, and rotation.  These 
	/// properties are not specific to a type of node, instead they are used to control 
	/// positioning and organization across all node types. Node derivitives 
	/// function as either library items that are inserted in a model to apply or a 
	/// dynamically generated object that define model boundaries, model positioning 
	/// within a model presenter scene, and special components.
	/// </remarks>
	public abstract class SceneNode : DSBase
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
			// Built lazily with no prefix, since this abstract type never issues IDs of its own.
			get{if(m_TypeProperties==null){m_TypeProperties = SerializableObject.GetTypeProperties(typeof(SceneNode), null);} return m_TypeProperties;} 
		}

		#endregion

		#region "-- public --"


		/// <summary>
		/// SceneNode SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public virtual System.String SubClass
		{
			get{ return "SceneNode" ;}
		}
		


		/// <summary>
		/// Conditions this instance before write operations
		/// </summary>
		protected override void Validate()
		{
			// The slot is looked up by name, so the lookup still works if the property numbers
			// change, while the name must match the property name exactly.
			if(this.Properties[this.TypeProperties.GetIndex("Position")]==null)
			{
				// A missing position or rotation becomes Vector.Empty before writing, so readers
				// of a saved node never see null for either value.
				this.Properties[this.TypeProperties.GetIndex("Position")] = Vector.Empty;
			}
			if(this.Properties[this.TypeProperties.GetIndex("Rotation")]==null)
			{
				this.Properties[this.TypeProperties.GetIndex("Rotation")] = Vector.Empty;
			}
			// The defaults are filled in before the base validation, so that validation already
			// sees non-null vectors.
			base.Validate();
		}

		#endregion

		#endregion

		#region Properties

		// Calulated

		#region Data Members
		/// <summary>
		/// A flag that indicates whether objects added below this SceneNode will be locked in 
		/// the model presenter scene graph, disabling all selection and editing during run-time.  
		/// This flag defaults to false (unlocked), but can be set to true to prevent users form 
		/// accidentally selecting or editing the contents of the model.
		/// </summary>
        [DataProperty(3)]
       public System.Boolean IsLocked
        {
			get{ return (System.Boolean)this.Properties[3];}
			set{ SetProperty(3, value); }
        }
        
		/// <summary>
		/// Overrides DSBase Name property to add attributes.
		/// </summary>
        [DataProperty(4)]
		override public System.String Name
        {
			get{ return (System.String)this.Properties[4];}
			set{ SetProperty(4, value); }
        }
        
		/// <summary>
		/// The point in design space where this node is positioned. Changes to this 
		/// value that take the node outside the model boundary will automatically resize 
		/// the model bounding box in the node's parent Model.
		/// </summary>
         [DataProperty(5)]
        public ELDENIA.Arena3D.Design.Vector Position
        {
			// Uses "as", so this returns null rather than throwing when the slot is empty before
			// Validate has filled it.
			get{ return this.Properties[5] as ELDENIA.Arena3D.Design.Vector;}
			set{ SetProperty(5, value); }
        }
        
		/// <summary>
		/// Defines the amount of rotation to be applied about the model space X, Y, and Z
		/// </summary>
         [DataProperty(6)]
        public ELDENIA.Arena3D.Design.Vector Rotation
        {
			get{ return this.Properties[6] as ELDENIA.Arena3D.Design.Vector;}
			set{ SetProperty(6, value); }
        }
       
		/// <summary>
		/// A flag that indicates the relative size of the node compared to.  The 
		/// value indicates a multiplier to be applied to the node's contents {1.0D)
		/// </summary>
        [DefaultValue(1.0D)]
        [DataProperty(7)]
        public System.Double Scale
        {
			// The unboxing cast throws if the slot holds no Double, and the DefaultValue attribute
			// of 1.0 is meant to keep it filled.
			get{ return (System.Double)this.Properties[7];}
			set{ SetProperty(7, value); }
        }
        		
		#endregion

		#endregion
		
		#region Events

		#endregion

		/// <summary>
		/// Returns an array of scene elements that comprise the node and all of its components.
		/// </summary>
		/// <returns>An array of ISceneElement</returns>
        public virtual ISceneElement[] ToArray()
        {
            // The base node has no scene elements; callers must accept null as well as an array.
            return null;
        }
    }
}
