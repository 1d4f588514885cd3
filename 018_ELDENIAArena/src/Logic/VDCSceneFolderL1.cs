/*
 * A virtual tree folder under a Scene that groups its objects by category. The ID joins the scene
 * ID and folder type, so separately built folders for the same scene and type are equal in ID. The
 * display name comes from the type and is cached the first time it is read.
 */
using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
	public class VDCSceneFolderL1 : VirtualDataClass
	{
		public VDCSceneFolderL1(Scene ssm, VDCSceneFolderL1Type type)
			: base(ssm)
		{
			m_Type = type;
			// Enum formatting uses the member name; for example, scene ID "S1" with Lights gives
			// "S1_Lights".
			m_ID = string.Format("{0}_{1}", ssm.ID, type);
			m_IsValid = true;
		}

		public Visualization Root
		{
			get { return (Visualization)RelatedDataObject.Root; }
		}

		private string GetFolderNameFromType()
		{
			switch (m_Type)
			{
				case VDCSceneFolderL1Type.AnimatedObjects:
					return "Animation Objects";
				case VDCSceneFolderL1Type.StaticObjects:
					return "Static Objects";
				case VDCSceneFolderL1Type.TransferObjects:
					return "Transfer Animation Objects";
				case VDCSceneFolderL1Type.Views:
					return "Views";
				case VDCSceneFolderL1Type.Lights:
					return "Lights";
				default:
					// Returned for any type value outside the five listed cases.
					return "error";
			}
		}

		public override string Name
		{
			get
			{
				// The name is worked out once, then reused from the cache.
				if (m_Name == null)
					m_Name = GetFolderNameFromType();
				return m_Name;
			}
		}

		public VDCSceneFolderL1Type Type
		{
			get { return m_Type; }
		}

		public new Scene RelatedDataObject
		{
			get { return base.RelatedDataObject as Scene; }
		}

		private VDCSceneFolderL1Type m_Type;
		private string m_Name;

		/// <summary>
		/// Always reports the folder as non-empty.
		/// </summary>
		public bool IsImpty()
		{
			return false;
		}
	}
}
