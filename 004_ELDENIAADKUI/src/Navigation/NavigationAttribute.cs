/*
 * Holds one name/value pair and converts it to and from the text form name=value. The name must be
 * non-empty, but the value may be null. ToString writes a null or empty value as nothing after the
 * separator, so both become "name=".
 */
using System;

namespace ELDENIA.ADK.UI.Navigation
{
	public class NavigationAttribute
	{
		public const string ATTRIBUTE_VALUE_SEPARATOR = "=";

		protected string m_Name;
		protected string m_Value;

		public NavigationAttribute(NavigationAttributeType type, string value)
			: this( type.ToString(), value )
		{
		
		}

		public NavigationAttribute( string name, string value )
		{
			if( name == null || name == string.Empty )
				throw new Exception( "Name parameter cannot be empty or null." );

			m_Name	= name;
			m_Value	= value;
		}

		public string Name
		{ 
			get{ return m_Name; } 
		}

		public string Value
		{ 
			get{ return m_Value; }
			set{ m_Value = value; }
		}

		public override string ToString() 
		{
			return m_Name + ATTRIBUTE_VALUE_SEPARATOR + ( ( m_Value == null || m_Value == string.Empty ) ? "" : m_Value );
		}

		/// <summary>
		/// Splits at the first separator only: "a=b=c" gives name "a" and value "b=c", and "a="
		/// gives a null value. Text with the separator at index 0, such as "=b", throws, as does
		/// text with no separator.
		/// </summary>
		public static NavigationAttribute Parse( string attributeStr )
		{
			NavigationAttribute paramData	= null;

			if( attributeStr != null && attributeStr != string.Empty )
			{
				int idx = attributeStr.IndexOf( ATTRIBUTE_VALUE_SEPARATOR );
				if( idx > 0 )
				{							
					string name = attributeStr.Substring( 0, idx );
					string value= null;
					if( idx < attributeStr.Length - 1 )
						value = attributeStr.Substring( idx+1 );

					paramData = new NavigationAttribute( name, value );
				}
				else throw new Exception( string.Format( "Invalid Input parameter \"{0}\"", attributeStr ) );
			}
			else throw new Exception( "Input parameter cannot be null or empty string" );

			return paramData;
		}
	}
}
