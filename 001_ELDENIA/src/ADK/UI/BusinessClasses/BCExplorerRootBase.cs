using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Base of the roots of explorer trees: the icon format of the tree and the toolbox groups
	/// that the editors of its objects offer.
	/// </summary>
	public abstract class BCExplorerRootBase : BCExplorerBase
	{
		protected BCExplorerRootBase(object data) : base(data)
		{
		}

		public virtual IconDisplayFormat IconFormat
		{
			get { return IconDisplayFormat.ImageList16; }
		}

		/// <summary>
		/// The toolbox groups of this root (null: none).
		/// </summary>
		public virtual ToolboxGroup[] GetToolboxGroups()
		{
			return null;
		}

		public override BCExplorerRootBase GetContextRoot()
		{
			return this;
		}
	}
}
