using System;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// Status of a business object. The good state has several names (Normal, Ok, Valid, Active,
	/// RealData, InProgress); the others are bits.
	/// </summary>
	[Flags]
	public enum BusinessClassStatus
	{
		Normal = 0,
		Ok = 0,
		Valid = 0,
		Active = 0,
		RealData = 0,
		InProgress = 0,
		/// <summary>Out of step with its data (e.g. a deleted record); not shown.</summary>
		Dirty = 1,
		/// <summary>Deleted from the document.</summary>
		Deleted = 2,
		/// <summary>Its data object is gone.</summary>
		Invalid = 4,
		Removed = 8,
		DataRemoved = 16,
		NotFound = 32,
		/// <summary>Not backed by document data.</summary>
		Local = 128,
		Borken = 256
	}
}
