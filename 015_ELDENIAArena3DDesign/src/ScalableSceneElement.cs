using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
		/// <summary>
		/// .NET representation of the Arena 'Scene.ScalableSceneElement' Object.
		/// </summary>
	
		public abstract class ScalableSceneElement : SceneElement, IScalableSceneElement
		{
			#region Static Type Information and Accessors
			/// <summary>
			/// Static, so this cache is separate from SceneElement's.
			/// </summary>
			private static TypePropertiesArray m_TypeProperties;
			
			public new static TypePropertiesArray TypePropertiesInfo
			{
				get {return m_TypeProperties == null? m_TypeProperties = GetTypeProperties(typeof(ScalableSceneElement), null): m_TypeProperties;}
			}
			#endregion
			

        public override string SubClass
        {
            get { return "ScalableSceneElement"; }
        }
			
			#region Public Properties
			
        /// <summary>
        /// The scale of this object (the root object's scale property defines the scale of the entire network)
        /// </summary>
        [DataProperty(6)][DefaultValue((double)1)]
        public double Scale								
        	{
        		// Slot 6 is unboxed as double, so it relies on a stored value such as the default
        		// of 1.
        		get { return (double)Properties[6]; }
        		set { SetProperty(6, value); }
        	}
			
			/// <summary>
			/// A public field, not a data property, so the property system does not track it.
			/// </summary>
			public Vector Size = Vector.Empty;
			
			#endregion
			
    }
}
