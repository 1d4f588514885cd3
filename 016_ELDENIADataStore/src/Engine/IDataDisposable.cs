namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A store object that tells whether it has been disposed (removed).
	/// </summary>
	public interface IDataDisposable
	{
		bool IsDisposed { get; }
	}
}
