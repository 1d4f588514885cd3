using System;

using ELDENIA.DataStore.Engine;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.ADK.UI.StandardFramework;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI;

using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.BusinessClasses;

using ELDENIA.Arena.UI.Forms.Visualization;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// Business class for node link
	/// </summary>
	[BusinessClass("ELDENIA.Arena.Logic.VDCSceneNodeTemplateLink")]
	public class BCSceneNodeTemplateLink : BCExplorerBase
	{
		#region Constants

		/// <summary>
		/// Tag for real node style templates node
		/// </summary>
		public const string TAG_STYLE_TEMPLATE = "sceneNodeTemplate";

		/// <summary>
		/// Tag for name of node style template
		/// </summary>
		public const string TAG_NAME = "name";

		/// <summary>
		/// Tag for type of node style template
		/// </summary>
		public const string TAG_TYPE = "type";

		#endregion

		#region Constructors

		/// <summary>
		/// Construct business class
		/// </summary>
		/// <param name="obj">VDC object</param>
		public BCSceneNodeTemplateLink(VDCSceneNodeTemplateLink obj) : 
			this(new ELDENIA.ADK.UI.DataMemberInfo(obj))
		{
		}

		/// <summary>
		/// Construct business class
		/// </summary>
		/// <param name="data">DataMember info</param>
		public BCSceneNodeTemplateLink(ELDENIA.ADK.UI.DataMemberInfo data) : 
			base(data.Data)
		{
		}

		#endregion

		#region Data

		/// <summary>
		/// Reference to dat object
		/// </summary>
		public ELDENIA.Arena3D.Design.SceneNodeTemplate Data
		{
			get
			{
				return ((VDCSceneNodeTemplateLink) base.Data).RelatedDataObject;
			}
		}

		#endregion
			
		#region EXPLORER MEMBERS:

		/// <summary>
		/// Get explorer children 
		/// </summary>
		/// <returns>Explorer children</returns>
		public override BCExplorerBase[] GetChildren ()
		{
			return null;
		}

		/// <summary>
		/// Get explorer id
		/// </summary>
		public override string ExplorerID
		{
			get 
			{ 
				return "EditorExplorerToolWindow"; 
			}
		}

		/// <summary>
		/// Virtual: Return Icon Key of this object or null if no Icon available for this object
		/// </summary>
		public override string IconKey
		{
			get 
			{
				GraphicsServiceProvider omGSP = GraphicsServiceProvider.Instance;
				string key = omGSP.GetOverlayedPictureItem(
					"OverlayLink",
					Data.Type.ToString().ToLower() + "template").Key;
				// Default templates use the black-and-white version of the icon.
				if (Data.IsDefault)
				{
					return omGSP.GetBWPictureItem(key).Key;
				}
				return key;
			}
		}

		/// <summary>
		/// Get name
		/// </summary>
		public override string Name 
		{
			get
			{
			// A default template shows a fixed label instead of its own name.
			if (Data.IsDefault == false)
			{
				return base.Name;
			}
			return "<default style>";
			}
		}

		/// <summary>
		/// Virtual: Return related data of parent
		/// </summary>
		/// <remarks>Overwrite for special behaviour</remarks>
		public override IMember ParentData
		{
			get
			{
				return ((VDCSceneNodeTemplateLink) base.Data).ParentDataObject;
			}
		}
		
		#endregion
	}

}
