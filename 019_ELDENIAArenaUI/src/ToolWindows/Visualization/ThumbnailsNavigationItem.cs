using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.Xml;

using ELDENIA.Arena.UI.Controls;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Dialogs;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Dialogs.Visualization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
	/// <summary>
	/// Represents a node in the thumbnails navigation
	/// </summary>
	public abstract class ThumbnailsNavigationItem
	{
		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public abstract bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs);
		protected abstract string ID { get; }
		public virtual ThumbnailsNavigationItem[] GetChildren() { return null; }
		/// <summary>
		/// Two items are equal when their IDs match, ignoring case. A plain string is also accepted
		/// and matched the same way, so an item can be compared directly with combo text or a
		/// stored path.
		/// </summary>
		public override bool Equals(object obj)
		{
			string thisName = this.ID;
			if (obj is string)
			{
				return (String.Compare(thisName, (string)obj, true) == 0);
			}

			return ((obj is ThumbnailsNavigationItem) &&
					 String.Compare(thisName, ((ThumbnailsNavigationItem)obj).ID, true) == 0);
		}
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}

	/// <summary>
	/// Represents any absolute path to a directory (browsed/recent/history/known entry)
	/// </summary>
	public class ThumbnailsDirectoryPathItem : ThumbnailsNavigationItem
	{
		const string TOOLTIP_FORMATTER = "[{0}]\r\n{1}\r\n{2} bytes\r\n{3}";
		private string m_path;
		private IThumbnailsNavigationParentList m_parent;

		/// <summary>
		/// Constructor for known absolute path entry (absolute path to directory)
		/// </summary>
		/// <param name="path">absolute path to browse</param>
		public ThumbnailsDirectoryPathItem(IThumbnailsNavigationParentList parent, string path)
		{
			m_parent = parent;
			m_path = path;
		}

		protected override string ID
		{
			get { return m_path; }
		}

		/// <summary>
		/// Creates a string representing this node
		/// </summary>
		/// <returns>the absolute path of the directory this entry point to</returns>
		public override string ToString()
		{
			return m_path;
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			// Any path object reaches here: recent entries, known entries, or a folder just picked
			// in the browse dialog.
			bool keepBrowsing = false;
			thumbs = null;
			selectedItemText = m_path;

			DirectoryInfo dirInfo = new DirectoryInfo(m_path);

			if (dirInfo.Exists)
			{
				// The parent's recent list is updated only once per navigation. The caller passes
				// true when the parent has already recorded this path, as the browse dialog does
				// through AddChild.
				if (sourceListUpdated == false)
				{
					m_parent.UpdateParentList(m_path);
					sourceListUpdated = true;
				}

				List<ThumbInfo> lThumbs = new List<ThumbInfo>();
				ThumbInfo thumb;

				FileInfo[] files = dirInfo.GetFiles();
				// With no files, thumbs stays null, but browsing still continues.
				if (files != null && files.Length > 0)
				{
					string tooltip;
					int i = 1;
					GraphicResourceProvider g = GraphicResourceProvider.Instance; // for populating without singeltons ?
					// check how many thumbnails of supported resource types we can build
					foreach (FileInfo file in files)
					{
						// Extensions are lower-cased before an exact comparison with the supported
						// lists, so ".PNG" and ".png" are treated the same.
						string ext = file.Extension.ToLower();
						// The tooltip index increases for every file, supported or not, so it is
						// the file's position in the folder listing. For example, if the first two
						// files are unsupported, the first thumbnail is labelled [3].
						tooltip = String.Format(TOOLTIP_FORMATTER,
							i++,
							file.FullName,
							file.Length,
							file.CreationTime);

						if (GraphicResourceProvider.MESH_EXTENSIONS_SUPPORTED.Any(delegate(string s) { return (ext == s); }))
						{
							thumb = new ThumbInfo(
								file.Name,
								file.FullName,
								"E",
								tooltip);
							lThumbs.Add(thumb);
						}
						else if (GraphicResourceProvider.BITMAP_EXTENSIONS_SUPPORTED.Any(delegate(string s) { return (ext == s); }))
						{
							thumb = new ThumbInfo(
								file.Name,
								file.FullName,
								"E",
								tooltip);
							lThumbs.Add(thumb);
						}
						else
						{
							// file not supported
						}
					}

					// build the list in only one step
					thumbs = lThumbs.ToArray();
				}

				keepBrowsing = true;
			}
			else
			{
				// A missing folder clears the flag and stops browsing, so the path is not promoted
				// in the recent list.
				sourceListUpdated = false;
				CReports.ReportInfo("Invalid source folder path", MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}

			return keepBrowsing;
		}
	}

	/// <summary>
	/// Represents a path to let's #ARENA's users to browser a directory
	/// </summary>
	public class ThumbnailsBrowseFolderItem : ThumbnailsNavigationItem, IThumbnailsNavigationParentList
	{
		const string BROWSE_LABEL = "   (Browse folder...)";

		private ComboBox m_combo;
		private ThumbnailsDirectoryRecentItemsList m_RecentList;
		private FolderBrowserDialogEx m_browser;

		/// <summary>
		/// Constructor for the special navigation item allowing user to browse a path (is using a shell std folder browser dialog)
		/// </summary>
		public ThumbnailsBrowseFolderItem(ComboBox comboControl, int recentListCapacity)
		{
			m_combo = comboControl;
			m_RecentList = new ThumbnailsDirectoryRecentItemsList(recentListCapacity);
			m_browser = FolderBrowserDialogEx.GetInstance("ThumbnailsBrowseFolderItem_Dialog");
			m_browser.InitialDirectoryUserPreferencesKey = "Environment/Settings/DefaultDocumentsLocation";
		}

		protected override string ID
		{
			get { return BROWSE_LABEL; }
		}

		/// <summary>
		/// Returns a string representing this node, here the text identifying a browsing node
		/// </summary>
		/// <returns>fake path - the special browse folder navigation direction</returns>
		public override string ToString()
		{
			return BROWSE_LABEL;
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			bool keepBrowsing = false;
			thumbs = null;
			selectedItemText = null;
			sourceListUpdated = false;

			// Cancelling the dialog returns false with null outputs and the flag cleared.
			DialogResult answer = m_browser.ShowDialog();
			if (answer == DialogResult.OK)
			{
				// The flag is set before the child navigates because AddChild has already added
				// the path to the recent list. Without it, the child would add the same path a
				// second time.
				sourceListUpdated = true;

				string dirPath = m_browser.SelectedPath;

				ThumbnailsNavigationItem dirNode = AddChild(dirPath);

				keepBrowsing = dirNode.Navigate(ref sourceListUpdated, out selectedItemText, out thumbs);
			}

			return keepBrowsing;
		}

		public ThumbnailsNavigationItem AddChild(string folderPath)
		{
			ThumbnailsNavigationItem newPath = new ThumbnailsDirectoryPathItem(this, folderPath);
			m_RecentList.Add(folderPath);
			return newPath;
		}

		/// <summary>
		/// Overrides so it handles the recent entries
		/// </summary>
		/// <returns>list of known/recent absolute path</returns>
		public override ThumbnailsNavigationItem[] GetChildren()
		{
			// Each recent path becomes a child. A path whose item cannot be constructed is skipped
			// rather than failing the whole list.
			string[] tg = m_RecentList.ToArray();

			if (tg != null)
			{
				List<ThumbnailsDirectoryPathItem> items = new List<ThumbnailsDirectoryPathItem>();

				foreach (string s in tg)
				{
					try
					{
						items.Add(new ThumbnailsDirectoryPathItem(this, s));
					}
					catch
					{ }
				}

				return items.ToArray();
			}
			else
			{
				return null;
			}
		}

		public void UpdateParentList(string selectedItem)
		{
			m_RecentList.Add(selectedItem);
		}

		/// <summary>
		/// This list of recently used folders is persisted in local settings, not in the project.
		/// The most recent entry comes first, and the list never holds more than the capacity after
		/// an Add.
		/// </summary>
		private class ThumbnailsDirectoryRecentItemsList
		{
			const string ID = "ThumbnailsDirectoryRecentItemsList";
			const string XML_ITEM_TAG = "item";

			private LocalSettingsServiceProvider m_lssp;
			private int m_capacity;
			private List<DirectoryInfo> m_items = new List<DirectoryInfo>();

			public ThumbnailsDirectoryRecentItemsList(int depth)
			{
				m_capacity = depth;
				m_lssp = LocalSettingsServiceProvider.Instance;
				Deserialize();
			}

			public string[] ToArray()
			{
				if (m_items == null)
				{
					return null;
				}

				string[] recent = new string[m_items.Count];

				for (int i = 0; i < m_items.Count; i++)
				{
					recent[i] = m_items[i].FullName;
				}

				return recent;
			}

			/// <summary>
			/// Add moves an existing entry to the front, matching paths without regard to case, or
			/// else inserts the new one at the front and drops the oldest past capacity. With
			/// capacity 3 and [A,B,C], adding B gives [B,A,C], and adding D then gives [D,B,A].
			/// </summary>
			public void Add(string dirPath)
			{
				try
				{
					DirectoryInfo dirInfo = new DirectoryInfo(dirPath);

					if (IsDirectoryContained(dirInfo.FullName))
					{
						int index = m_items.FindIndex(delegate(DirectoryInfo d) { return String.Compare(d.FullName, dirInfo.FullName, true) == 0; });
						m_items.RemoveAt(index);
					}

					m_items.Insert(0, dirInfo);
					if (m_items.Count > m_capacity)
					{
						m_items.RemoveAt(m_items.Count - 1);
					}

					// Every change is written back at once. Any failure, such as a malformed path,
					// is swallowed, and in that case the list may be left unsaved.
					Serialize();
				}
				catch
				{
				}
			}

			#region Privates

			private bool IsDirectoryContained(string directoryPath)
			{
				foreach (DirectoryInfo dirInfo in m_items)
				{
					if (String.Compare(dirInfo.FullName, directoryPath, true) == 0)
					{
						return true;
					}
				}

				return false;
			}

			/// <summary>
			/// Only folders that still exist are loaded, and at most capacity of them. The counter
			/// drops only for existing folders, so missing entries do not use up slots.
			/// </summary>
			private void Deserialize()
			{
				XmlNode root = m_lssp.GetLocalSettings("Visualization", ID);
				m_items.Clear();
				if (root != null)
				{
					DirectoryInfo dirInfo;
					string dir;
					XmlNodeList nodes = root.SelectNodes(XML_ITEM_TAG);
					int capacity = m_capacity; // make sure we get at the most the number we need
					foreach (XmlNode node in nodes)
					{
						try
						{
							dir = node.InnerText;
							dirInfo = new DirectoryInfo(dir);
							if (dirInfo.Exists)
							{
								if (capacity-- > 0)
								{
									m_items.Add(dirInfo);
								}
							}
						}
						catch
						{
						}
					}
				}
			}

			/// <summary>
			/// Each folder is written as one &lt;item&gt; element holding its full path. Elements
			/// follow list order, so the most recent comes first.
			/// </summary>
			private void Serialize()
			{
				StringBuilder sb = new StringBuilder();

				foreach (DirectoryInfo dirInfo in m_items)
				{
					sb.Append(String.Format("<{0}>{1}</{0}>",
						XML_ITEM_TAG,
						System.Security.SecurityElement.Escape(dirInfo.FullName)));
				}

				m_lssp.SetLocalSettingsXml("Visualization", ID, sb.ToString());
			} 
			#endregion
		}
	}

	/// <summary>
	/// Represents a path to let's #ARENA's users to browser a known Style Libraries Repository
	/// ex: /Styles/Entities/Back-Gen/...
	/// </summary>
	public class ThumbnailsBrowseStyleItem : ThumbnailsNavigationItem, IThumbnailsNavigationParentList
	{
		const string BROWSE_LABEL = "   (Browse style class...)";

		private ComboBox m_combo;
		private ThumbnailsProjectStylesRecentItemsList m_RecentList;

		/// <summary>
		/// Constructor for the special navigation item allowing user to browse a style library (is using a shell std folder browser dialog)
		/// </summary>
		public ThumbnailsBrowseStyleItem(ComboBox comboControl, int recentListCapacity)
		{
			m_combo = comboControl;
			m_RecentList = new ThumbnailsProjectStylesRecentItemsList(recentListCapacity);
		}

		protected override string ID
		{
			get { return BROWSE_LABEL; }
		}

		/// <summary>
		/// Returns a string representing this node, here the text identifying a browsing node
		/// </summary>
		/// <returns>fake path - the special browse style library navigation direction</returns>
		public override string ToString()
		{
			return BROWSE_LABEL;
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			bool keepBrowsing = false;
			thumbs = null;
			selectedItemText = null;
			sourceListUpdated = false;

			// The style recent list holds template IDs, while the combo shows the Styles path of
			// each item.
			StyleBrowserDialog dlStyle = new StyleBrowserDialog();
			DialogResult answer = dlStyle.ShowDialog();
			if (answer == DialogResult.OK)
			{
				SceneNodeTemplate styleClass = dlStyle.SelectedStyle;

				// If OK is pressed with no style chosen, true is still returned so the view keeps
				// its state.
				if (styleClass != null)
				{
					// The flag is set before the child navigates so the child does not record the
					// ID again.
					sourceListUpdated = true;

					ThumbnailsNavigationItem style = new ThumbnailsProjectStyleClassItem(this, styleClass);

					// Contains relies on the ID-based Equals, so a style that is already listed is
					// not added again here.
					if (!m_combo.Items.Contains(style))
					{
						m_RecentList.Add(styleClass.ID);
					}
					// The combo text is set explicitly because a double-click in the dialog
					// bypasses the combo's own selection.
					m_combo.Text = style.ToString(); // ensures navigation via double cliking in the dialog also update the combo...
					keepBrowsing = style.Navigate(ref sourceListUpdated, out selectedItemText, out thumbs);
				}
				else
				{
					// no style class selected
					keepBrowsing = true; // fake selection (otherwise visualization might appear to crash)
				}
			}

			return keepBrowsing;
		}

		/// <summary>
		/// Overrides so it handles the recent entries
		/// </summary>
		/// <returns>list of known/recent absolute path</returns>
		public override ThumbnailsNavigationItem[] GetChildren()
		{
			// Recent IDs that no longer resolve to a SceneNodeTemplate in the current document are
			// dropped from the children.
			string[] ids = m_RecentList.ToArray();

			if (ids != null)
			{
				BCRootBase m_root = CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot;

				List<ThumbnailsProjectStyleClassItem> items = new List<ThumbnailsProjectStyleClassItem>();

				SceneNodeTemplate node;
				foreach (string id in ids)
				{
					try
					{
						node = m_root.GetObjectByID(id) as SceneNodeTemplate;
						if (node != null)
						{
							items.Add(new ThumbnailsProjectStyleClassItem(this, node));
						}
					}
					catch
					{
					}
				}

				return items.ToArray();
			}
			else
			{
				return null;
			}
		}

		#region IThumbnailsNavigationParentList Members

		/// <summary>
		/// Names are matched against each template's Styles path, ignoring case, for example
		/// "Styles\Entities\Name". This runs only when the project has a scene design.
		/// </summary>
		public bool ExistsChild(string fullName)
		{
			ELDENIA.Arena3D.Design.Visualization project = (ELDENIA.Arena3D.Design.Visualization) CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot.Data;
			if (project.SceneDesign != null)
			{
				ThumbnailsProjectStyleClassItem item;
				foreach (SceneNodeTemplate template in project.Library.Templates)
				{
					item = new ThumbnailsProjectStyleClassItem(this, template);
					if (String.Compare(fullName, item.ToString(), true) == 0)
						return true;
				}
			}

			return false;
		}

		public ThumbnailsNavigationItem AddChild(string fullName)
		{
			ELDENIA.Arena3D.Design.Visualization project = (ELDENIA.Arena3D.Design.Visualization) CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot.Data;
			if (project.SceneDesign != null)
			{
				ThumbnailsProjectStyleClassItem item;
				foreach (SceneNodeTemplate template in project.Library.Templates)
				{
					item = new ThumbnailsProjectStyleClassItem(this, template);
					if (String.Compare(fullName, item.ToString(), true) == 0)
					{
						m_RecentList.Add(template.ID);
						return item;
					}
				}
			}

			// An unknown name throws instead of returning null, so callers should check
			// ExistsChild first.
			throw new NullReferenceException("child '" + fullName + "' doesn't exist");
		}

		public void UpdateParentList(string selectedItemID)
		{
			m_RecentList.Add(selectedItemID);
		}

		#endregion

		#region Private structures

		/// <summary>
		/// This list of recent style IDs is stored inside the project document, joined by '|', so
		/// it travels with the project rather than with local settings.
		/// </summary>
		private class ThumbnailsProjectStylesRecentItemsList
		{
			private const char LIST_SEPARATOR = '|';

			private ELDENIA.Arena3D.Design.Visualization m_visualization;
			private int m_capacity;
			private List<string> m_items = new List<string>();

			public ThumbnailsProjectStylesRecentItemsList(int depth)
			{
				m_capacity = depth;
				m_visualization = (ELDENIA.Arena3D.Design.Visualization)CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot.Data;
				Deserialize();
			}

			public string[] ToArray()
			{
				if (m_items == null)
				{
					return null;
				}

				return m_items.ToArray();
			}

			/// <summary>
			/// This follows the same rule as the folder list, most recent first and the oldest
			/// dropped past capacity, but IDs are compared with case.
			/// </summary>
			public void Add(string styleID)
			{
				if (m_items.Contains(styleID))
				{
					int index = m_items.IndexOf(styleID);
					m_items.RemoveAt(index);
				}
				m_items.Insert(0, styleID);
				if (m_items.Count > m_capacity)
				{
					m_items.RemoveAt(m_items.Count - 1);
				}
				Serialize();
			}

			#region Privates

			/// <summary>
			/// The loaded IDs are not trimmed to capacity here.
			/// </summary>
			private void Deserialize()
			{
				m_items.Clear();
				if (!String.IsNullOrEmpty(m_visualization.ThumbnailsRecentStyles))
				{
					try
					{
						string xml = m_visualization.ThumbnailsRecentStyles;
						string[] ids = m_visualization.ThumbnailsRecentStyles.Split(LIST_SEPARATOR);
						if (ids != null && ids.Length > 0)
						{
							m_items.AddRange(ids);
						}
					}
					catch (Exception ex)
					{
						CReports.ReportError(ex);
					}
				}
			}

			private void Serialize()
			{
				if (m_items.Count > 0)
				{
					m_visualization.ThumbnailsRecentStyles = String.Join(Char.ToString(LIST_SEPARATOR), m_items.ToArray());
				}
				else
				{
					// An empty list is stored as null rather than as an empty string.
					m_visualization.ThumbnailsRecentStyles = null;
				}
			}

			#endregion
		} 

		#endregion
	}

	/// <summary>
	/// Represents a known path to #ARENA's users to browse the Style Library
	/// ex: /Styles/Entities/Back-Gen
	/// </summary>
	public class ThumbnailsProjectStyleClassItem : ThumbnailsNavigationItem
	{
		const string TOOLTIP_FORMATTER = "[{0}]\r\n{1}\r\n{2}\r\n{3} frames";
		public const string STYLES = "Styles";
		private const string FOLDER_ENTITIES = "Entities";
		private const string FOLDER_RESOURCES = "Resources";
		private const string FOLDER_GLOBALS = "Global Variables";
		private const string FOLDER_Transporters = "Transporters";

		private SceneNodeTemplate m_styleClass;
		private IThumbnailsNavigationParentList m_parent;
		private string m_Path;

		public ThumbnailsProjectStyleClassItem(IThumbnailsNavigationParentList parent, SceneNodeTemplate styleClass)
		{
			m_parent = parent;
			m_styleClass = styleClass;
			m_Path = GetPathString();
		}

		/// <summary>
		/// The path is "Styles\&lt;type folder&gt;\&lt;name&gt;", for example an Entity named Box
		/// gives "Styles\Entities\Box". A type outside the four cases leaves the folder empty,
		/// giving "Styles\\Box".
		/// </summary>
		private string GetPathString()
		{
			string folder = null;
			switch (m_styleClass.Type)
			{
				case SceneNodeType.Entity:
					folder = FOLDER_ENTITIES;
					break;
				case SceneNodeType.Resource:
					folder = FOLDER_RESOURCES;
					break;
				case SceneNodeType.Transporter:
					folder = FOLDER_Transporters;
					break;
				case SceneNodeType.GlobalVariable:
					folder = FOLDER_GLOBALS;
					break;
			}

			string path = String.Format(@"{2}\{0}\{1}", folder, m_styleClass.Name, STYLES);
			return path;
		}

		protected override string ID
		{
			get { return m_Path; }
		}

		/// <summary>
		/// Creates a string representing this node
		/// </summary>
		/// <returns>the /Styles/* path of the directory this entry point to</returns>
		public override string ToString()
		{
			return m_Path;
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			thumbs = null;
			selectedItemText = m_Path;

			// The parent records the template ID, not the display path.
			if (sourceListUpdated == false)
			{
				sourceListUpdated = true;
				m_parent.UpdateParentList(m_styleClass.ID);
			}

			GraphicResourceProvider g = GraphicResourceProvider.Instance; // for populating without singeltons ?

			// There is one thumbnail per state, tagged "S", with its 1-based index in the tooltip.
			// A class with no states leaves thumbs null.
			int countStates = m_styleClass.States.Count;
			if (countStates > 0)
			{
				thumbs = new ThumbInfo[countStates];

				SceneNodeState state;
				string tooltip;
				for (int i = 0; i < countStates; i++)
				{
					state = m_styleClass.States[i];

					tooltip = String.Format(TOOLTIP_FORMATTER,
						i + 1,
						state.Name,
						state.Mesh.ResourceFile.Name,
						state.Mesh.ResourceFile.NumberOfFrames);

					thumbs[i] = new ThumbInfo(
						state.Name,
						state.ID,
						"S",
						tooltip);
				}
			}

			// This always continues browsing, even when nothing is shown.
			return true;
		}
	}

	/// <summary>
	/// Represents a known path to #ARENA's users to browse the Resources (meshes, textures) Library
	/// ex: /Resources/Textures
	/// </summary>
	public class ThumbnailsProjectResourceFolderItem : ThumbnailsNavigationItem
	{
		const string TOOLTIP_FORMATTER = "[{0}]\r\n{1}\r\n{2} frames";
		public const string MESHES = "Meshes";
		public const string TEXTURES = "Textures";

		private ResourceType m_libraryPathType;

		public ThumbnailsProjectResourceFolderItem(ResourceType libraryPathType)
		{
			m_libraryPathType = libraryPathType;
		}

		protected override string ID
		{
			get { return ToString(); }
		}

		/// <summary>
		/// Returns a string representing this node, here the text identifying browsing Resources node
		/// </summary>
		/// <returns>fake path - the special browse budnle resources navigation direction</returns>
		public override string ToString()
		{
			switch (m_libraryPathType)
			{
				case ResourceType.Mesh:
					return MESHES;
				case ResourceType.Bitmap:
					return TEXTURES;
			}

			return "ThumbnailsProjectResourceFolderItem: invalid item";
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			// The resources view has no recent list, so the flag is always cleared.
			thumbs = null;
			sourceListUpdated = false;
			selectedItemText = ToString();

			GraphicResourceProvider g = GraphicResourceProvider.Instance; // for populating without singeltons ?

			List<ThumbInfo> lThumbs = new List<ThumbInfo>();
			ThumbInfo thumb;

			Library defInfo = ((ELDENIA.Arena3D.Design.Visualization)CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot.Data).Library;

			int i = 1;
			// thumbs is null only when the library has no graphic resources at all. Otherwise it
			// is an array, possibly empty, of the matching type.
			int countGraphiResources = defInfo.GraphicResources.Count;
			if (countGraphiResources > 0)
			{
				foreach (ResourceFile res in defInfo.GraphicResources)
				{
					// Application resources are excluded, and the tooltip index counts matching
					// resources only, starting at 1.
					if (res.IsApplicationResource == false && m_libraryPathType == res.Type)
					{
						string tooltip = String.Format(TOOLTIP_FORMATTER, i++, res.Name, res.NumberOfFrames);
						thumb = new ThumbInfo(res.Name, res.ID, "R", tooltip);
						lThumbs.Add(thumb);
					}
				}

				thumbs = lThumbs.ToArray();
			}

			return true;
		}
	}

	/// <summary>
	/// Represents a path to let's #ARENA's users to browser a model Library
	/// ex: /Project.lnb
	/// app:/Model.doe
	/// </summary>
	public class ThumbnailsBrowseLibraryItem : ThumbnailsNavigationItem, IThumbnailsNavigationParentList
	{
		/// <summary>
		/// Libraries are identified by a '|' separated string whose third field is shown to the
		/// user.
		/// </summary>
		const string BROWSE_LABEL = "   (Browse library...)";

		private ComboBox m_combo;
		private ThumbnailsLibraryRecentItemsList m_RecentList;

		/// <summary>
		/// Constructor for the special navigation item allowing user to browse a library (is using a shell std folder browser dialog)
		/// </summary>
		public ThumbnailsBrowseLibraryItem(ComboBox comboControl, int recentListCapacity)
		{
			m_combo = comboControl;
			m_RecentList = new ThumbnailsLibraryRecentItemsList(recentListCapacity);
		}

		protected override string ID
		{
			get { return BROWSE_LABEL; }
		}

		/// <summary>
		/// Returns a string representing this node, here the text identifying a browsing node
		/// </summary>
		/// <returns>fake path - the special browse library navigation direction</returns>
		public override string ToString()
		{
			return BROWSE_LABEL;
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			bool keepBrowsing = false;
			thumbs = null;
			selectedItemText = null;
			sourceListUpdated = false;

			using (var dlLibrary = new LibraryBrowserDialog())
			{
				DialogResult answer = dlLibrary.ShowDialog();
				if (answer == DialogResult.OK)
				{
					string library = dlLibrary.SelectedLibrary;

					// An empty selection after OK still returns true so the view keeps its state.
					if (!String.IsNullOrEmpty(library))
					{
						sourceListUpdated = true;

						ThumbnailsNavigationItem libraryItem = new ThumbnailsLibraryClassItem(this, library);

						if (!m_combo.Items.Contains(libraryItem))
						{
							m_RecentList.Add(library);
						}
						// The combo text is set explicitly because a double-click in the dialog
						// bypasses the combo's own selection.
						m_combo.Text = libraryItem.ToString(); // ensures navigation via double cliking in the dialog also update the combo...
						keepBrowsing = libraryItem.Navigate(ref sourceListUpdated, out selectedItemText, out thumbs);
					}
					else
					{
						// no library selected
						keepBrowsing = true; // fake selection (otherwise visualization might appear to crash)
					}
				}
			}

			return keepBrowsing;
		}

		/// <summary>
		/// Overrides so it handles the recent entries
		/// </summary>
		/// <returns>list of known/recent absolute path</returns>
		public override ThumbnailsNavigationItem[] GetChildren()
		{
			string[] ids = m_RecentList.ToArray();

			if (ids != null)
			{
				BCRootBase m_root = CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot;

				List<ThumbnailsLibraryClassItem> items = new List<ThumbnailsLibraryClassItem>();
				foreach (string id in ids)
				{
					try
					{
						if (id != null)
						{
							items.Add(new ThumbnailsLibraryClassItem(this, id));
						}
					}
					catch
					{ }
				}

				return items.ToArray();
			}
			else
			{
				return null;
			}
		}

		#region IThumbnailsNavigationParentList Members

		public void UpdateParentList(string selectedItemID)
		{
			m_RecentList.Add(selectedItemID);
		}

		#endregion

		#region Private structures

		/// <summary>
		/// Recent library strings are persisted in local settings with no existence check on load,
		/// and at most capacity are read.
		/// </summary>
		private class ThumbnailsLibraryRecentItemsList
		{
			const char LIST_SEPARATOR = '|';
			const string ID = "ThumbnailsLibraryRecentItemsList";
			const string XML_ITEM_TAG = "item";

			private ELDENIA.Arena3D.Design.Visualization m_visualization;
			private int m_capacity;
			private List<string> m_items = new List<string>();

			public ThumbnailsLibraryRecentItemsList(int depth)
			{
				m_capacity = depth;
				m_visualization = (ELDENIA.Arena3D.Design.Visualization) CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot.Data;
				Deserialize();
			}

			public string[] ToArray()
			{
				if (m_items == null)
				{
					return null;
				}

				return m_items.ToArray();
			}

			/// <summary>
			/// Add moves an existing entry to the front, comparing with case, and drops the oldest
			/// entry past capacity.
			/// </summary>
			public void Add(string itemID)
			{
				if (m_items.Contains(itemID))
				{
					int index = m_items.IndexOf(itemID);
					m_items.RemoveAt(index);
				}
				m_items.Insert(0, itemID);
				if (m_items.Count > m_capacity)
				{
					m_items.RemoveAt(m_items.Count - 1);
				}
				Serialize();
			}

			#region Privates

			private void Deserialize()
			{
				XmlNode root = LocalSettingsServiceProvider.Instance.GetLocalSettings("Visualization", ID);
				m_items.Clear();
				if (root != null)
				{
					string item;
					XmlNodeList nodes = root.SelectNodes(XML_ITEM_TAG);
					int capacity = m_capacity; // make sure we get at the most the number we need
					foreach (XmlNode node in nodes)
					{
						try
						{
							item = node.InnerText;
							if (capacity-- > 0)
							{
								m_items.Add(item);
							}
						}
						catch
						{
						}
					}
				}
			}

			private void Serialize()
			{
				StringBuilder sb = new StringBuilder();

				foreach (string item in m_items)
				{
					// Each string is written as the inner text of one <item> element, most recent
					// first.
					sb.Append(String.Format("<{0}>{1}</{0}>", XML_ITEM_TAG, System.Security.SecurityElement.Escape(item)));
				}

				LocalSettingsServiceProvider.Instance.SetLocalSettingsXml("Visualization", ID, sb.ToString());
			}

			#endregion
		} 

		#endregion
	}

	/// <summary>
	/// Represents any absolute path to a directory (browsed/recent/history/known entry)
	/// </summary>
	public class ThumbnailsLibraryClassItem : ThumbnailsNavigationItem
	{
		private string m_lib;
		private IThumbnailsNavigationParentList m_parent;

		/// <summary>
		/// Constructor for known absolute path entry (absolute path to directory)
		/// </summary>
		/// <param name="path">absolute path to browse</param>
		public ThumbnailsLibraryClassItem(IThumbnailsNavigationParentList parent, string lib)
		{
			m_parent = parent;
			m_lib = lib;
		}

		protected override string ID
		{
			get { return m_lib; }
		}

		/// <summary>
		/// Creates a string representing this node
		/// </summary>
		/// <returns>the absolute path of the directory this entry point to</returns>
		public override string ToString()
		{
			// The display text is the third '|' field, or empty when there are fewer than three
			// fields. For example, "x|y|Lib" shows "Lib".
			if (m_lib != null)
			{
				string[] items = m_lib.Split('|');
				if (items != null && items.Length >= 3)
				{
					return items[2];
				}
			}
			return String.Empty;
		}

		/// <summary>
		/// Navigation and selection behavior
		/// </summary>
		/// <param name="sourceListUpdated">flag indicating if the list has been updated</param>
		/// <param name="selectedItemText">path to this selection, or null</param>
		/// <param name="thumbs">array of ThumbInfo or null</param>
		/// <returns>true to keep browsing, false to stop, d'uh</returns>
		public override bool Navigate(ref bool sourceListUpdated, out string selectedItemText, out ThumbInfo[] thumbs)
		{
			thumbs = null;
			selectedItemText = String.Empty;

			string[] items = m_lib.Split('|');
			// Navigation requires exactly three fields. Any other count yields empty text, no
			// thumbnails and no recent-list update, yet still returns true.
			if (items != null && items.Length == 3)
			{
				selectedItemText = items[2];

				if (sourceListUpdated == false)
				{
					sourceListUpdated = true;
					m_parent.UpdateParentList(m_lib);
				}

				thumbs = new ThumbInfo[1];
				// A single thumbnail, tagged "L", carries the whole identifier string as both its
				// name and its key.
				thumbs[0] = new ThumbInfo(m_lib, m_lib, "L", null);
			}
			return true;
		}
	}
}
