namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Base of the business objects that stand for a data object of a document (objects that
	/// can refer to one another).
	/// </summary>
	public abstract class BCObjectBase : BCBase
	{
		protected BCObjectBase(object data) : base(data)
		{
		}
	}
}
