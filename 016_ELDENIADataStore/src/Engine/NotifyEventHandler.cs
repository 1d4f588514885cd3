/*
 * Signature of the store's Notify event carrying NotifyEventArgs.
 */
namespace ELDENIA.DataStore.Engine
{
	public delegate void NotifyEventHandler(object sender, NotifyEventArgs e);
}
