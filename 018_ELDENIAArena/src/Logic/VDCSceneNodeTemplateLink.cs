using System;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// The style class (template) of a scene object, shown under that object in the explorer. The ID
	/// joins the parent's and the template's IDs, so each object's link is its own tree node; with no
	/// parent (the style class editor) it is the template's ID.
	/// </summary>
	public class VDCSceneNodeTemplateLink : VirtualDataClass
	{
		private IMember m_ParentDataObject;

		public VDCSceneNodeTemplateLink(SceneNodeTemplate template, IMember parent)
			: base(template)
		{
			m_ParentDataObject = parent;
			if (parent != null && template != null)
			{
				m_ID = string.Format("{0}_{1}", parent.ID, template.ID);
			}
			m_IsValid = template != null;
		}

		public new SceneNodeTemplate RelatedDataObject
		{
			get { return base.RelatedDataObject as SceneNodeTemplate; }
		}

		public IMember ParentDataObject
		{
			get { return m_ParentDataObject; }
		}

		public override string Name
		{
			get { return RelatedDataObject != null ? RelatedDataObject.Name : string.Empty; }
		}
	}
}
