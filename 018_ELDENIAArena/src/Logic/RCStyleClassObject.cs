using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// Tree render class of the style class editor's objects (style class, states).
	/// </summary>
	public class RCStyleClassObject: RCBase
	{
		public RCStyleClassObject(BCStyleClassObjectBase BusinessClass, 
			IconDisplayFormat iconFormat, bool WithUpdateNode, object context)
			: base(BusinessClass, iconFormat, WithUpdateNode, context)
		{
		}

		protected override void OnSelected()
		{
			((BCStyleClassObjectBase)SCReference).Selected = true;
		}
	}
}
