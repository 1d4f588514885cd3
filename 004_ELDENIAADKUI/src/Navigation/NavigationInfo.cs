using System;
namespace ELDENIA.ADK.UI.Navigation
{
	using ELDENIA.RENTANIX;
	/// <summary>
	/// Represents the navigation info regarding one object
	/// Is part of NavigationInfo chain for current object inclusive
	/// then the Navigation is performed sequentially - starting from the first element in the chain
	/// and moving to the next element
	/// </summary>
	public class NavigationInfo
	{

		#region Constants 

		public const string NAVIGATION_SEGMENT_SEPARATOR = "/";

		/// <summary>
		/// If string starts with this tag, it means that navigation path is relative
		/// to the currently viewed object
		/// </summary>
		public const string NAVIGATION_RELATIVE_ROOT = "//";

		protected const string XML_NODE_NAVIGATION_INFO = "navigationInfo";
		protected const string XML_ATTRIBUTE_NAVIGATION_RULE = "navigationRule";
		protected const string XML_ATTRIBUTE_NAVIGATION_PATH = "navigationPath";


		private const string BOOKMARK_PREFIX = "BK";
		#endregion

		#region Members
		/// <summary>
		/// The navigation path - contains segments separated by SLASH ("/")
		/// Each segment presents part of the parent object data: 
		/// Each segment may include multiple attributes
		/// e.g. the navigation path:
		/// [Relation]=RDM1/[PID]=001,[Longitude]=35.3432/[Longitude]=437.7774
		/// means that the next view should be bound to:
		/// Data objects that correspond the reference object which has a relation named RDM1, 
		/// and those data objects, in addition, have a PID Attribute with rules PID="001"
		/// and Longitude = 35.3432
		/// and the other segment should be bound to:
		/// dataObjects that correspond the reference object which has a previously defined relation, 
		/// and those data objects, in addition, have a Longitude Attribute with rules
		/// Longitude = 437.7774
		/// </summary>
		protected NavigationSegment m_NavigationPath;

		/// <summary>
		/// Defines the rule to be executed when some segment along the natigation 
		/// is a failure
		/// </summary>
		protected NavigationFailureRule m_FailureRule;

		/// <summary>
		/// This flags identifies whether the navigation path is relative or absolute
		/// in relative navigation path, the first segment path is relative to the 
		/// next form in the current form viewing stack
		/// while in absolute navigation path - the first form depends only on the form information
		/// in the intial navigation stack
		/// </summary>
		protected bool m_IsNavigationPathRelative = false;
		#endregion 

		#region Constructors

		/// <summary>
		/// A constructor that creates a NavigationInfo of a certain object by its ID
		/// </summary>
		/// <param name="dataObjectID">The data ID of the target data object</param>
		public NavigationInfo(string dataObjectID, NavigationFailureRule navigationFailureRule)
		{
			if(dataObjectID != null && dataObjectID != string.Empty)
			{
				// A path built from a record ID is a single relative segment with no neighbours.
				NavigationAttribute navData = new NavigationAttribute(NavigationAttributeType.DataID, dataObjectID);
				m_IsNavigationPathRelative = true;
				m_NavigationPath = new NavigationSegment(null, new NavigationAttribute[]{navData});
				m_FailureRule = navigationFailureRule;
			}
			else
				throw new Exception ("Input parameter \"dataObjectID\" cannot be null or empty string");
		}

		/// <summary>
		/// constructor for absolute navigation path 
		/// </summary>
		public NavigationInfo(NavigationSegment navigationPath, NavigationFailureRule navigationFailureRule) 
			: this (navigationPath, navigationFailureRule, false)
		{
		}

		/// <summary>
		/// Constructs the navigation info from the navigation path given as a segment
		/// </summary>
		public NavigationInfo(NavigationSegment navigationPath, NavigationFailureRule navigationFailureRule, bool isRelativePath) 
		{
			if(navigationPath != null)
			{
				m_NavigationPath = navigationPath;
				m_FailureRule = navigationFailureRule;
				m_IsNavigationPathRelative = isRelativePath;
				// The given segment may be in the middle of a chain, so the info always starts
				// from the chain's first segment.
				MoveToFirstSegment();
			}
			else
				throw new Exception ("Input parameter \"navigationPath\" cannot be null");
		}

		/// <summary>
		/// constructor for absolute navigation path 
		/// </summary>
		public NavigationInfo(NavigationSegment[] navigationPathSegments, NavigationFailureRule navigationFailureRule) 
			: this(navigationPathSegments, navigationFailureRule, false)
		{
		}

		/// <summary>
		/// Constructs the navigation info from a navigation path segment objects
		/// the navigation path is considered as array of navigation segment chained one to each other
		/// </summary>
		public NavigationInfo(NavigationSegment[] navigationPathSegments, NavigationFailureRule navigationFailureRule, bool isRelativePath) 
		{
			if(navigationPathSegments != null && navigationPathSegments.Length > 0)
			{
				m_NavigationPath = navigationPathSegments[0];
				m_IsNavigationPathRelative = isRelativePath;

				// fill the rest of the path
				NavigationSegment pathIterator = m_NavigationPath;
				// Links are set in array order, so the array's order is the navigation order. A
				// null element throws here.
				for(int i = 1; i < navigationPathSegments.Length; i++)
				{
					navigationPathSegments[i].PreviousSegment = pathIterator;
					pathIterator.NextSegment = navigationPathSegments[i];
					pathIterator = navigationPathSegments[i];
				}
				m_FailureRule = navigationFailureRule;
			}
			else
				throw new Exception ("Input parameter \"navigationPathSegments\" cannot be null or empty array");
		}
		#endregion 

		#region Public Members
		/// <summary>
		/// Returns the current segment of the navigation path
		/// </summary>
		public NavigationSegment NavigationPath
		{
			get { return m_NavigationPath; }
		}

		public NavigationFailureRule NavigationFailureRule
		{
			get { return m_FailureRule; }
			set { m_FailureRule = value; }
		}

		public bool IsRelativeNavigationPath 
		{ 
			get { return m_IsNavigationPathRelative; }
		}

		/// <summary>
		/// Gets or sets path bookmark
		/// bookmark is a string thet might be used later to synchronize the current position in the path
		/// </summary>
		public string NavigationPathBookmark 
		{ 
			get 
			{
				// count the segments preceding the current one
				int index = 0;
				// The index is the number of segments before the current one, so the first segment
				// gives "BK0" and the third gives "BK2". The setter relies on this by stepping
				// forward that many times from the start.
				for(NavigationSegment segment = NavigationPath; segment.PreviousSegment != null; segment = segment.PreviousSegment)
					index ++;

				return BOOKMARK_PREFIX + index.ToString();
			}
			set 
			{
				// sets the bookmark: traverse the path from the beggining to the given bookmark position
				if(value == null || value.IndexOf(BOOKMARK_PREFIX) != 0 || value.Length <= BOOKMARK_PREFIX.Length)
					throw new Exception("Invalid bookmark string");
				try 
				{
					string indexStr = value.Substring(BOOKMARK_PREFIX.Length);
					// A negative number such as "BK-1" parses, skips the loop and leaves the
					// position on the first segment.
					int index = System.Convert.ToInt32(indexStr);
					// position the bookmark at the begining of the path
					MoveToFirstSegment();
					while(index > 0)
					{
						index--;
						if(this.NavigationPath.NextSegment != null)
							MoveToNextSegment();
						else
							throw new Exception("Cannot synchronize bookmark position because navigation path was changed");
					}
				}
				catch (Exception ex)
				{
					// Every failure is rethrown as "Invalid bookmark string", with the original
					// exception kept as the inner one. This includes a bad number and a path
					// shorter than the bookmark.
					throw new Exception("Invalid bookmark string", ex);
				}
			}

		}

		/// <summary>
		/// Sets the next segment in the path to the current NavigationPath
		/// Returns false if no next segment in the path exists
		/// </summary>
		public bool MoveToNextSegment()
		{
			// At the last segment the position stays put and false is returned, so callers can
			// tell that the path ended.
			if(m_NavigationPath.NextSegment != null)
			{
				m_NavigationPath = m_NavigationPath.NextSegment;
				return true;
			}

			return false;
		}

		/// <summary>
		/// positions the path on the first segment
		/// </summary>
		public void MoveToFirstSegment()
		{
			while(m_NavigationPath.PreviousSegment != null)
				m_NavigationPath = m_NavigationPath.PreviousSegment;
		}

		/// <summary>
		/// Returns a navigation info sharing the current path and failure rule
		/// </summary>
		public NavigationInfo Clone()
		{
			// Segments are passed by reference, not copied, so relinking the chain through either
			// instance changes both. The clone keeps the relative flag and the current position.
			NavigationInfo clonedNavigationInfo = new NavigationInfo(m_NavigationPath, m_FailureRule, m_IsNavigationPathRelative);
			clonedNavigationInfo.m_NavigationPath = m_NavigationPath;
			return clonedNavigationInfo;
		}

		public string GetNavigationPathString()
		{
			// A local iterator is used so that building the string does not move the current
			// position. The output always covers the whole chain.
			NavigationSegment pathIterator = m_NavigationPath;
			// move to the beggining of the path
			while(pathIterator.PreviousSegment != null)
				pathIterator = pathIterator.PreviousSegment;

			string str = pathIterator.ToString();
			while(pathIterator.NextSegment != null)
			{
				pathIterator = pathIterator.NextSegment;
				str += NAVIGATION_SEGMENT_SEPARATOR + pathIterator.ToString();
			}

			if(IsRelativeNavigationPath)
				return NAVIGATION_RELATIVE_ROOT + str;

			return str;
		}

		public void WriteToXml(System.Xml.XmlTextWriter writer)
		{
			writer.WriteStartElement(XML_NODE_NAVIGATION_INFO); 
			writer.WriteAttributeString(XML_ATTRIBUTE_NAVIGATION_RULE, this.NavigationFailureRule.ToString()); 
			writer.WriteAttributeString(XML_ATTRIBUTE_NAVIGATION_PATH, GetNavigationPathString()); 
			writer.WriteEndElement();			
		}

		public static NavigationInfo CreateFromXml(System.Xml.XmlTextReader reader)
		{
			NavigationInfo navigationInfo = null;
			// Returns null when the reader is not on a navigationInfo element, when an attribute
			// is missing, or when parsing fails. Errors are reported, not thrown.
			if(reader.NodeType == System.Xml.XmlNodeType.Element && reader.Name == XML_NODE_NAVIGATION_INFO)
			{
				string navigationFailureRuleStr, navigationPathStr;
				bool elementIsCorrupted = false;
				navigationFailureRuleStr = reader.GetAttribute(XML_ATTRIBUTE_NAVIGATION_RULE);
				if(navigationFailureRuleStr == null)
				{
					CReports.ReportInfo(string.Format("Attribute '{0}' was not found in navigation info '{1}'", 
						XML_ATTRIBUTE_NAVIGATION_RULE, reader.ReadOuterXml()), 
						System.Windows.Forms.MessageBoxButtons.OK, 
						System.Windows.Forms.MessageBoxIcon.Error);
					
					elementIsCorrupted = true;
				}
				navigationPathStr = reader.GetAttribute(XML_ATTRIBUTE_NAVIGATION_PATH);
				if(navigationPathStr == null)
				{
					CReports.ReportInfo(string.Format("Attribute '{0}' was not found in navigation info '{1}'", 
						XML_ATTRIBUTE_NAVIGATION_PATH, reader.ReadOuterXml()), 
						System.Windows.Forms.MessageBoxButtons.OK, 
						System.Windows.Forms.MessageBoxIcon.Error);
					elementIsCorrupted = true;
				}

				if(!elementIsCorrupted)
				{
					try 
					{
						// The rule is written by its enum name and parsed case-insensitively. An
						// unknown name throws here and is reported below, leaving the result null.
						NavigationFailureRule navFailureRule = (NavigationFailureRule)Enum.Parse(typeof(NavigationFailureRule), navigationFailureRuleStr, true);
						navigationInfo = NavigationInfo.FromNavigationPathString(navigationPathStr, navFailureRule);
					}
					catch(Exception exx)
					{
						CReports.ReportError(exx);
					}
					
				
				}
			}

			return navigationInfo;
		}

		/// <summary>
		/// Generates NavigationInfo from a string in the format of navigation path
		/// </summary>
		public static NavigationInfo FromNavigationPathString(string navigationPathStr, NavigationFailureRule navigationFailureRule)
		{
			if(navigationPathStr != null && navigationPathStr != string.Empty)
			{
				bool isRelativePath = false;
				if(navigationPathStr.StartsWith(NAVIGATION_RELATIVE_ROOT))
				{
					isRelativePath = true;
					navigationPathStr = navigationPathStr.Substring(NavigationInfo.NAVIGATION_RELATIVE_ROOT.Length);
				}
				// This is the reverse of GetNavigationPathString. It round-trips only while no
				// segment's text contains "/", because such a segment would be split in two.
				string[] segmentsStr = navigationPathStr.Split(NavigationInfo.NAVIGATION_SEGMENT_SEPARATOR.ToCharArray());
			
				NavigationSegment[] navigationPath = (NavigationSegment[])Array.CreateInstance(typeof(NavigationSegment), segmentsStr.Length);
		
				// parse segments	
				for(int i = 0; i < segmentsStr.Length; i++)
				{
					navigationPath[i] = NavigationSegment.Parse(segmentsStr[i]);
				}
			
				NavigationInfo theNavigationInfo = new NavigationInfo(navigationPath, navigationFailureRule, isRelativePath);

				return theNavigationInfo;
			}
			else
				throw new Exception ("Input parameter \"navigationPathStr\" cannot be null or empty string");
		}

		/// <summary>
		/// Returns a string that represents the current object.
		/// </summary>
		/// <returns>A string that represents the current object.</returns>
		public override string ToString()
		{
			// For example, a relative path A/B gives "//A/B+" followed by the rule name.
			return this.GetNavigationPathString()+"+"+this.NavigationFailureRule.ToString();
		}
		#endregion
	}

}
