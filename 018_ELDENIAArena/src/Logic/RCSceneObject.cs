/*
 * Render class for scene-object tree nodes; selecting a node marks its scene-object business class
 * as selected.
 */
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// RenderClass for Scene Object. Overrides OnSelected.
	/// </summary>
	public class RCSceneObject: RCBase
	{
		#region Constructors		
		
		public RCSceneObject(BCSceneObjectBase BusinessClass, 
			IconDisplayFormat iconFormat, bool WithUpdateNode, object context)
			: base(BusinessClass, iconFormat, WithUpdateNode, context)
		{
		}
		#endregion Constructors

		protected override void OnSelected()
        {
			((BCSceneObjectBase)SCReference).Selected = true;			
		}
	}
}
