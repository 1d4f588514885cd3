using System.IO;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Base of the document nodes of the solution explorer: a document file that can be
	/// excluded from the solution.
	/// </summary>
	public abstract class BCDocumentBase : BCExplorerRootBase
	{
		protected BCDocumentBase(object data) : base(data)
		{
		}

		/// <summary>
		/// The document's file.
		/// </summary>
		public abstract FileInfo File { get; }

		public virtual bool IsExcludeEnabled
		{
			get { return false; }
		}

		public virtual string ExcludeCommandToolTip
		{
			get { return null; }
		}

		public virtual bool ExcludeValidation()
		{
			return IsExcludeEnabled;
		}

		/// <summary>
		/// Removes the document from the solution; true when it was done.
		/// </summary>
		public virtual bool Exclude()
		{
			return false;
		}
	}
}
