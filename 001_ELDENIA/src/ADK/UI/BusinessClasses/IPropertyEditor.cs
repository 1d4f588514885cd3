using System;
using System.ComponentModel;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// An object that the Properties window shows for a business object.
	/// </summary>
	public interface IPropertyEditor
	{
		/// <summary>The business object edited.</summary>
		BCBase DataObject { get; }
		string DisplayName { get; }
		string HelpTopic { get; }
		/// <summary>Raised when the edited object's name changed.</summary>
		event EventHandler NameChanged;
		/// <summary>Raised when the grid must show the values again.</summary>
		event EventHandler RefreshContent;
		/// <summary>Raised after a property was changed through the editor.</summary>
		event PropertyChangedHandler PropertyChanged;
		/// <summary>Called by the grid after it changed property (part of parent, or null).</summary>
		void OnPropertyChanged(PropertyDescriptor property, PropertyDescriptor parent);
		/// <summary>Reads the values of the edited object again.</summary>
		void OnRefreshContent();
	}
}
