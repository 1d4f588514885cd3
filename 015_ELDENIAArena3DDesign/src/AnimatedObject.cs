using System;
using System.Drawing.Drawing2D;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Description of AnimatedObject.
	/// </summary>
	public abstract class AnimatedObject : SimSceneNode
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
			// Lazy schema with no prefix, since this abstract type issues no IDs itself.
			get{if(m_TypeProperties==null){m_TypeProperties = SerializableObject.GetTypeProperties(typeof(AnimatedObject), null);} return m_TypeProperties;} 
		}

		#endregion

		#region "-- public --"


		/// <summary>
		/// AnimatedObject SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public override System.String SubClass
		{
			get{ return "AnimatedObject" ;}
		}
		

	/// <summary>
	/// Returns the SceneNodeState object that will be selected by default in the Preview tab.
	/// </summary>
		public SceneNodeState GetPreviewState()
		{	//if the PreviewStateIndex is not 0, return state at that index.
			int StateIndex = this.PreviewStateIndex ;
			// When there is no template the count is -1, so both index checks below fail and the
			// method returns null.
			int StateCount = this.Template==null ? -1 : this.Template.States.Count ;
			// if the PreviewStateIndex is not 0 AND valid, return state at that index.
			if (StateIndex > 0 && StateIndex < StateCount)
				return this.Template.States[StateIndex];
				
			//otherwise return index 0 state.
			//Reset the PreviewStateIndex to 0.. to make sure it works the next time.
			if (StateCount > 0)
			{
				// This getter writes to the model: an index that is out of range, or a zero index,
				// is stored back as 0.
				this.PreviewStateIndex = 0;
				return this.Template.States[0];
			}
			
			//if nothing else is returned above return null.. we failed miserably.
			return null;
		}

		#endregion

		#endregion

		#region Properties

		// Calulated

		#region Data Members
		/// <summary>
		/// Index of the preview state for this AnimatedObject instance 
		/// (changes with the 'preview state tool' in Design Studio)
		/// </summary>
        [DefaultValue(0)]
        [DataProperty(9)]
        public System.Int32 PreviewStateIndex
        {
			get{ return (System.Int32)this.Properties[9];}
			set{ SetProperty(9, value); }
        }
        
		/// <summary>
		/// Identifies the SceneNodeTemplate referenced through 
		/// this instance.
		/// </summary>
        [DataProperty(10, PropertyName="Template")]
        [ReferenceProperty]
        public System.String TemplateID
        {
			get{ return (System.String)this.Properties[10];}
        }

		/// <summary>
		/// Object referenced through this instance
		/// </summary>
        [XmlIgnore()]
        [SingleReferenceProperty]
        public SceneNodeTemplate Template
        {
            get
			{ 
		  		// Throws rather than returning null once disposed, so a disposed object is not
		  		// mistaken for one with no template.
		  		if(true == this.IsDisposed)
		  			throw new ObjectDisposedException("AnimatedObject");
				// Resolves the stored ID against the objects with type prefix "33" and yields null
				// if the lookup does not give a SceneNodeTemplate.
				return this.GetReferenceProperty("33", this.TemplateID) as SceneNodeTemplate;			
            }
		    set
            {
                SetReferenceProperty(10, value);
            }
        }
                
		#endregion
		#endregion
		
		#region Events

		#endregion

		/// <summary>
		/// Returns an array of scene elements that comprise the node and all of its components.
		/// </summary>
		/// <returns>An array of ISceneElement</returns>
        public override ISceneElement[] ToArray()
        {
            List<ISceneElement> elements = new List<ISceneElement>();

            if (this.Template != null)
            {
                foreach (SceneNodeState state in this.Template.States)
                {
                    // States with no mesh are skipped, so the result can be shorter than the state
                    // list.
                    if (state.Mesh != null)
                        elements.Add(state.Mesh);
                }
            }

            if (elements.Count > 0)
                return elements.ToArray();

            // Returns null rather than an empty array, matching the base contract.
            return null;
        }
    }
}
