using System;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/**
	 * @class CrossRefTargetAttribute
	 * @brief
	 *   This attribute, when applied to a class marks that class as taking
	 *   the referent role in a relationship.
	 * @see CrossRefSourceAttribute
	 */
	public class CrossRefTargetAttribute : System.Attribute
	{ 
		/**
		 * @constructor public CrossRefTargetAttribute(Type targetType)
		 * @brief Initializes an attribute instance with the type marking the target.
		 */
		public CrossRefTargetAttribute(System.Type targetType) 
		{  
			// The type is stored unchecked. Note the getter is ReferenceServiceType, unlike
			// ReferentServiceType on the source attribute.
			_targetType = targetType; 
		}

		public System.Type ReferenceServiceType
		{
			get{return _targetType;}
		}

		protected readonly System.Type _targetType;
	}
}
