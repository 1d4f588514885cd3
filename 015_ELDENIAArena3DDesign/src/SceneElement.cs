using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
		/// <summary>
		/// .NET representation of the Arena 'Scene.SceneElement' Object.
		/// </summary>
	
		public abstract class SceneElement : DSBase, ISceneElement
		{
			#region Static Type Information and Accessors
			/// <summary>
			/// Static cache built on first access by GetTypeProperties, with a null id prefix.
			/// </summary>
			private static TypePropertiesArray m_TypeProperties;
			
			public new static TypePropertiesArray TypePropertiesInfo
			{
				// Lazily fills the cache.
				get {return m_TypeProperties == null? m_TypeProperties = GetTypeProperties(typeof(SceneElement), null): m_TypeProperties;}
			}
			#endregion
			

        public virtual string SubClass
        {
            // Subclasses override this to report their own subclass name.
            get { return "SceneElement"; }
        }
			
			#region Public Properties
        /// <summary>
        /// 0-basead Index of scene element.  Use with caution!!  This does not account for all scene elements, just graphics.
        /// </summary>
        [DataProperty(3)]
        public int Index								
        	{
        		// Slot 3 is unboxed as int; a null here would throw on the cast.
        		get { return (int)Properties[3]; }
        		set { SetProperty(3, value); }
        	}
			
        /// <summary>
        /// Spatial position of this object relative to it's parent.
        /// </summary>
        [DataProperty(4)]
        public Vector Position								
        	{
        		get { return Properties[4] as Vector; }
        		set { SetProperty(4, value); }
        	}
			
        /// <summary>
        /// Orientation of this object relative to it's parent.
        /// </summary>
        [DataProperty(5)]
        public Vector Rotation								
        	{
        		get { return Properties[5] as Vector; }
        		set { SetProperty(5, value); }
        	}
			#endregion

			#region Enforce Validity Methods
			///<remarks>Default or initial values should be set here (post-construct) to allow for serialization optimization.</remarks>
			protected override void Validate()
			{
				// Missing vectors default to Vector.Empty after construction, so the getters never
				// return null for a validated object.
				if (Properties[TypeProperties.GetIndex("Position")] == null) Properties[TypeProperties.GetIndex("Position")] = Vector.Empty;
				if (Properties[TypeProperties.GetIndex("Rotation")] == null) Properties[TypeProperties.GetIndex("Rotation")] = Vector.Empty;
				// Defaults are filled in before the base validation runs.
				base.Validate();
			}
			#endregion
    }
}
