using System;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Names a file beside the package assembly that registration installs as a common component
	/// (shared assembly, COM server or custom tool) for the given user group.
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
	public class CommonComponentAttribute : Attribute
	{
		private string m_FileName;
		private CommonComponentType m_Type;
		private TargetCommonComponentUserGroup m_TargetUserGroup;
		private Type m_CustomRegisterToolType;

		public CommonComponentAttribute(string fileName, CommonComponentType type, TargetCommonComponentUserGroup targetUserGroup)
		{
			m_FileName = fileName;
			m_Type = type;
			m_TargetUserGroup = targetUserGroup;
		}

		public string FileName
		{
			get { return m_FileName; }
		}

		public CommonComponentType Type
		{
			get { return m_Type; }
		}

		public TargetCommonComponentUserGroup TargetUserGroup
		{
			get { return m_TargetUserGroup; }
		}

		/// <summary>
		/// Class (implementing ICommonComponentCustomRegisterTool) that registers the file when Type
		/// names none of the built-in ways.
		/// </summary>
		public Type CustomRegisterToolType
		{
			get { return m_CustomRegisterToolType; }
			set { m_CustomRegisterToolType = value; }
		}

		public ICommonComponentCustomRegisterTool CustomRegisterTool
		{
			get { return m_CustomRegisterToolType == null ? null : (ICommonComponentCustomRegisterTool)Activator.CreateInstance(m_CustomRegisterToolType); }
		}
	}
}
