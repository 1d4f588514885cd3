/*
 * Delegate type of IPropertyEditor.PropertyChanged, carrying the changed property's
 * PropertyChangedArgs.
 */
namespace ELDENIA.ADK.UI.BusinessClasses
{
	public delegate void PropertyChangedHandler(object sender, PropertyChangedArgs args);
}
