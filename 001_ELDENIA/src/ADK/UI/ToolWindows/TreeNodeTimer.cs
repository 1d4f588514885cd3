/*
 * Windows Forms timer that, on each Tick with a TickEx subscriber, raises TickEx with the assigned
 * RCBase node and the Info object, passing on the Tick sender.
 */
namespace ELDENIA.ADK.UI.ToolWindows
{
	using System;

	using ELDENIA.ADK.UI;
	using ELDENIA.ADK.UI.RenderClasses;

	internal class TreeNodeTimer : System.Windows.Forms.Timer
	{
		internal delegate void TickExEventHandler(object sender, ExplorerNodeEventArgs e);
		internal event TickExEventHandler TickEx;

		// Data
		private RCBase _treeNode;
		/// <summary>
		/// Free-form payload handed unchanged to TickEx handlers.
		/// </summary>
		internal object Info;

		internal TreeNodeTimer ()
		{
			this.Tick += new EventHandler(TreeNodeTimer_Tick);
		}

		internal RCBase TreeNode
		{
			get {return this._treeNode;}
			set {this._treeNode = value;}
		}

		private void TreeNodeTimer_Tick(object sender, EventArgs e)
		{
			if (this.TickEx != null)
			{
				TickEx(sender, new ExplorerNodeEventArgs(this._treeNode, this.Info));
			}
		}

	}
}
