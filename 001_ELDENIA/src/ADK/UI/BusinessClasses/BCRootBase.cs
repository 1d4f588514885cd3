using ELDENIA.DataStore.Engine;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Base of the root business object of a loaded document. Its data is the document's root
	/// data object, which finds the document's members by ID.
	/// </summary>
	public abstract class BCRootBase : BCExplorerRootBase
	{
		protected BCRootBase(object data) : base(data)
		{
		}

		/// <summary>
		/// The document's root data object (the document's own properties, e.g. TaskListItems).
		/// </summary>
		public new dynamic Data
		{
			get { return UnderlyingData; }
		}

		/// <summary>
		/// The member of the document with that ID (null when there is none).
		/// </summary>
		public IMemberMutable GetObjectByID(string id)
		{
			IRootMember root = UnderlyingData as IRootMember;
			return root == null ? null : root.GetObjectByID(id) as IMemberMutable;
		}
	}
}
