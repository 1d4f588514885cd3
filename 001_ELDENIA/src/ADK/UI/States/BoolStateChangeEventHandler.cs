/*
 * Handler signature taking the sender and a BoolStateChangeEventArgs with the new value.
 */
namespace ELDENIA.ADK.UI.States
{
	public delegate void BoolStateChangeEventHandler(object sender, BoolStateChangeEventArgs args);
}
