/*
 * Represents one navigation step as an optional service ID followed by a bracketed,
 * semicolon-separated list of attributes, and converts between that text form and objects.
 * ToString writes the form and Parse reads it back, both using the same bracket and separator
 * constants. Segments can be linked both ways through PreviousSegment and NextSegment, but nothing
 * in this class sets those links.
 */
using System;

namespace ELDENIA.ADK.UI.Navigation
{
	public class NavigationSegment
	{
		#region One navigation step constants
		public const string ATTRIBUTES_LEFT_BRACKET = "[";
		public const string ATTRIBUTES_RIGHT_BRACKET = "]";
		public const string ATTRIBUTES_LIST_SEPARATOR = ";";
		#endregion

		#region Structure of navigation step
		private NavigationSegment m_Previous;
		private NavigationSegment m_Next;
		private string m_NavigationServiceID;
		NavigationAttributesCollection m_Attributes;
		#endregion

        public NavigationSegment(string navigationServiceID, params NavigationAttribute[] navigationAttributes)
        {
			// An empty ID is stored as null, so "" and null behave the same and ToString then
			// writes no ID prefix.
			m_NavigationServiceID = (navigationServiceID == string.Empty ? null : navigationServiceID);

			m_Attributes = new NavigationAttributesCollection();

            // A null or empty params array leaves the attribute collection empty but never null.
            if (!(navigationAttributes == null) && (navigationAttributes.Length > 0))
            {
                for (int i = 0; i < navigationAttributes.Length; i++)
                {
                    m_Attributes.Add(navigationAttributes[i]);
                }
            }
        }

		#region Public methods

		public NavigationSegment PreviousSegment
		{
			get{return m_Previous;}
			set{m_Previous = value;}
		}

		public NavigationSegment NextSegment
		{
			get{return m_Next;}
			set{m_Next = value;}
		}

		public string NavigationServiceID
		{
			get{return m_NavigationServiceID;}
		}

		public NavigationAttributesCollection NavigationAttributes
		{
			get{return m_Attributes;}
		}

		public string DataObjectID
		{
			get
			{
				// The collection is indexed by attribute type here, and a missing DataID attribute
				// gives null rather than an exception.
				NavigationAttribute navAttr = NavigationAttributes[NavigationAttributeType.DataID];

				if(navAttr != null)
				{
					return navAttr.Value;
				}
				else
				{
					return null;
				}
			}
		}

		public string ControlID
		{
			get
			{
				NavigationAttribute navAttr = NavigationAttributes[NavigationAttributeType.ControlID];

				if(navAttr != null)
				{
					return navAttr.Value;
				}
				else
				{
					return null;
				}
			}
		}

		public override string ToString()
		{
			string str = "";
            
            if (m_NavigationServiceID != null)
            {
                str += m_NavigationServiceID;
            }
            
			// strTemp stays null until the first attribute, so the separator only goes between
			// attributes and a segment with no attributes gets no brackets; e.g. ID "Svc" with
			// attributes a and b gives "Svc[a;b]".
			string strTemp = null;

			for(int i = 0; i < m_Attributes.Count; i++)
			{
			    NavigationAttribute navAttr = m_Attributes[i];
			    strTemp = strTemp + (strTemp == null ? "" : ATTRIBUTES_LIST_SEPARATOR) + navAttr.ToString();
			}

			if(strTemp != null)
			{
				str += ATTRIBUTES_LEFT_BRACKET + strTemp + ATTRIBUTES_RIGHT_BRACKET;
			}

			return str;
		}

		public static NavigationSegment Parse(string segmentStr)
		{
			NavigationSegment segment = null;

			if(segmentStr != null && segmentStr != string.Empty)
			{
				int indexLeftBracket = segmentStr.IndexOf(ATTRIBUTES_LEFT_BRACKET);

				if(indexLeftBracket > -1)
				{
                    // A string that starts with the bracket, such as "[x]", gives a segment with
                    // no service ID.
                    if (indexLeftBracket > 0)
                    {
                        segment = new NavigationSegment(segmentStr.Substring(0, indexLeftBracket));
                    }
                    else
                    {
                        segment = new NavigationSegment(null);
                    }

					// Only the first right bracket counts, and any text after it is dropped; e.g.
					// "Svc[a;b]tail" gives ID "Svc" with attributes "a" and "b".
					int indexRightBracket = segmentStr.IndexOf(ATTRIBUTES_RIGHT_BRACKET);
					if(indexRightBracket > -1 && indexRightBracket > indexLeftBracket)
					{
						string attributesStr = segmentStr.Substring(indexLeftBracket + 1, indexRightBracket - indexLeftBracket - 1);
						
						if(attributesStr != null && attributesStr != string.Empty)
						{
							// Split keeps empty pieces, so "a;;b" passes an empty string to
							// NavigationAttribute.Parse.
							string[] parsedAttributes = attributesStr.Split(ATTRIBUTES_LIST_SEPARATOR.ToCharArray());
							for(int i = 0; i < parsedAttributes.Length; i++)
							{
								segment.NavigationAttributes.Add(NavigationAttribute.Parse(parsedAttributes[i]));
							}
						}
					}
					else
					{
						// Reached when there is no right bracket or the first one comes before the
						// left bracket, as in "]Svc[a".
						throw new Exception("Invalid syntax of input segment string: missing right bracket.");
					}
				}
				else
				{
					segment = new NavigationSegment(segmentStr);
				}

			}
			else
			{
				// Null and empty input are both rejected rather than giving an empty segment.
				throw new Exception("Input parameter cannot be null or empty string");
			}

			return segment;
		}


		#endregion
	}
}
