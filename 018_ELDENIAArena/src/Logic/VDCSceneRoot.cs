using System;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// Root of a scene's explorer tree, built over the scene; it takes the scene's ID.
	/// </summary>
	public class VDCSceneRoot : VirtualDataClass
	{
		public VDCSceneRoot(Scene scene)
			: base(scene)
		{
			m_IsValid = true;
		}

		public new Scene RelatedDataObject
		{
			get { return base.RelatedDataObject as Scene; }
		}

		public override string Name
		{
			get { return RelatedDataObject.Name; }
		}
	}
}
