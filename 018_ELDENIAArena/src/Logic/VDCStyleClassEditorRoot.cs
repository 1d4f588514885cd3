/*
 * A virtual root node for editing one SceneNodeTemplate. Its ID is the template ID followed by
 * "_CONTEXT_ROOT". Name and Type are read from the template on each access, so they follow later
 * changes to it.
 */
using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
	public class VDCStyleClassEditorRoot:VirtualDataClass
	{
		public VDCStyleClassEditorRoot(SceneNodeTemplate styleClassTemplate, IActionHistoryContext historyContext):base(styleClassTemplate)
		{
			m_ID = string.Format("{0}_CONTEXT_ROOT", styleClassTemplate.ID);
			HistoryContext = historyContext;
			m_IsValid = true;
		}

		public override string Name
		{
			get { return RelatedDataObject.Name; }
		}

		public new SceneNodeTemplate RelatedDataObject
		{
			get { return base.RelatedDataObject as SceneNodeTemplate; }
		}

		public SceneNodeType Type
		{
			get { return RelatedDataObject.Type; }
		}

		/// <summary>
		/// Set only in the constructor; this is the history context given by the caller.
		/// </summary>
		public IActionHistoryContext HistoryContext { get; private set; }

	}
}
