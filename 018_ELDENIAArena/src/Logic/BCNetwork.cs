/*
 * Adds the scene tree behaviour for a Network data object. The object sits under the Path
 * second-level folder of its scene and shows no prefix icon. Static helpers read every link in the
 * Siman model from ArenaServiceProvider. GetNetworkLinks keys each link by its Id, and
 * GetValueFromXml extracts its begin and end intersection IDs from XML property values.
 */
using System.Collections.Generic;
using System.IO;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using Image = System.Drawing.Image;
using Color = System.Drawing.Color;
using ELDENIA.Arena3D.Design;
using System.Xml;

namespace ELDENIA.Arena.Logic
{
	[BusinessClassAttribute("ELDENIA.Arena3D.Design.Network")]
	public class BCNetwork : BCSceneObjectBase
	{
		public new ELDENIA.Arena3D.Design.Network Data
		{
			get { return (ELDENIA.Arena3D.Design.Network) base.Data; }
		}

		public const string ICON_KEY = "networklink";

		public BCNetwork(ELDENIA.Arena3D.Design.Network obj) : this(new DataMemberInfo(obj))
		{
		}

		public BCNetwork(DataMemberInfo data) : base(data)
		{
		}

		public override string IconKey
		{
			get { return ICON_KEY; }
		}
		public override string PrefixIconKey { get { return null; } }
		public override string PrefixIconToolTip { get { return null; } }

		public override IMember ParentData
		{
			get
			{
				return new VDCSceneFolderL2((Scene) Data.Owner, VDCSceneFolderL2Type.Path);
			}
		}
		/// <summary>
		/// A plain value holder for one link and the IDs of the intersections at its two ends.
		/// </summary>
		public struct NetworkLink
		{
			public string Name;
			public string BeginIntersection;
			public string EndIntersection;
		}
		public struct Network
		{
			public string Name;
			/// <summary>
			/// Keyed by link name, the same key GetNetworkLinks uses.
			/// </summary>
			public Dictionary<string, NetworkLink> Links;
		}
		
		public static Dictionary<string, NetworkLink> GetNetworkLinks()
		{
			Dictionary<string, NetworkLink> links = new Dictionary<string, NetworkLink>();
			IList<ISimanObject> modelLinks = ArenaServiceProvider.Instance.GetSimanObjectsList(SimanObjectSpace.LinksList);
			foreach(ISimanObject iso in modelLinks)
			{
				NetworkLink link= new NetworkLink();
				link.Name = iso.Id;
				// These property values are XML fragments; only their text content is kept.
				link.BeginIntersection = GetValueFromXml(iso.GetPropertyValueByName("Beginning Intersection ID"));
				link.EndIntersection = GetValueFromXml(iso.GetPropertyValueByName("Ending Intersection ID"));

				// Dictionary.Add throws ArgumentException if two model links share an Id.
				links.Add(link.Name, link);
			}
			return links;
		}

		/// <summary>
		/// Reads the first node and returns its text. For example, "&lt;v&gt;I1&lt;/v&gt;" gives
		/// "I1", while a self-closing "&lt;v/&gt;" gives an empty string.
		/// </summary>
		public static string GetValueFromXml(string xmlString)
		{
			string intersection = "";
			XmlTextReader reader = new XmlTextReader(new StringReader(xmlString));
			// With no resolver, no external DTDs or entities are fetched while parsing.
			reader.XmlResolver = null;
			// Whitespace-only nodes are skipped, so Read lands on the element and not on leading
			// blanks.
			reader.WhitespaceHandling = WhitespaceHandling.None;
			reader.Read();
			if (!reader.IsEmptyElement)
			{
				intersection = reader.ReadString();
			}
			reader.Close();
			return intersection;
		}
    }
}
