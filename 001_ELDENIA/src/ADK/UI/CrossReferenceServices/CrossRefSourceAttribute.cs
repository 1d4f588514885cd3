using System;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/**
	 * @class CrossRefSourceAttribute
	 * @brief
	 *   This attribute, applied to a class, marks the class as taking the referrer role,
	 *   and marks the referrer SS-type 
	 * @see CrossRefTargetAttribute
	 */
	public class CrossRefSourceAttribute : System.Attribute
	{ 
		/**
		 * @constructor public CrossRefSourceAttribute(Type sourceType)
		 * @brief Initializes an attribute instance with the type marking the source.
		 */
		public CrossRefSourceAttribute(System.Type sourceType) 
		{  
			_sourceType = sourceType; 
		}

		/// <summary>
		/// XReferentBase.Create instantiates this type with the data object, so it must derive from
		/// XReferentBase and take that object in a constructor. Otherwise the fallback type is
		/// used.
		/// </summary>
		public System.Type ReferentServiceType
		{
			get{return _sourceType;}
		}

		protected readonly System.Type _sourceType;
	}
}
