using System.ComponentModel;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI.Data;
using ELDENIA.ADK.Logic;
using ELDENIA.ADK;
using ELDENIA.ADK.UI.Utilities;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
	/// <summary>Represents a Storage in the PropertyGrid.</summary>
	[PropertyWrapperClass("ELDENIA.Arena3D.Design.Storage")]
	[PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWStorage")]
	public class PGWStorage : PGWHoldingArea
	{

		public PGWStorage(BCStorage bcObj, bool readOnly) : base(bcObj, readOnly)
		{
		}

		[Browsable(false)]
		public override string HelpTopic { get { return "Storage.htm"; } }

		[Browsable(false)]
		new public ELDENIA.Arena3D.Design.Storage Data
		{
			get { return (ELDENIA.Arena3D.Design.Storage)m_BCBaseObject.UnderlyingData; }
		}

		/// <summary>
		/// This function returns the Data property ActionHistoryPath without the individual element 
		/// indexes - the path is only unique for objects under the same owner (e.g. model)
		/// </summary>
		public override ActionHistoryPath GetRootPath()
		{
			// The cast throws if the owner is not a Scene.
			ELDENIA.Arena3D.Design.Scene scene = (ELDENIA.Arena3D.Design.Scene)Data.Owner;

			for (int i = 0; i < scene.Storages.Count; i++)
			{
				ELDENIA.Arena3D.Design.Storage storage = scene.Storages[i];
				// Matched by ID, not reference, so another instance with the same ID finds this
				// position.
				if (Data.ID == storage.ID)
				{
					return GetRootPath(i);
				}
			}

			// Null when no storage in the scene has this ID.
			return null;
		}

		/// <summary>
		/// Static method to create the first two levels of a path for a storage with index
		/// </summary>
		static public ActionHistoryPath GetRootPath(int collectionIndex)
		{
			ActionHistoryPath rootPath = new ActionHistoryPath("Storage");
			// Position-based, e.g. the third storage gives "Storage" then "2", so it shifts when
			// earlier storages are removed.
			rootPath.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
			
			return rootPath;
		}

		/// <summary>Called to determine this object's name if it's not unique.</summary>
		protected override string GetUniqueName(string baseName, int index)
		{
			ELDENIA.Arena3D.Design.Scene scene = (ELDENIA.Arena3D.Design.Scene)Data.Owner;
			return GetUniqueName(scene, Data, baseName, index);
		}

		/// <summary>Called to determine a unique name.</summary>
		static private string GetUniqueName(ELDENIA.Arena3D.Design.Scene scene, ELDENIA.Arena3D.Design.Storage storage, string baseName, int index)
		{
			// Index 0 yields the bare base name; otherwise the index follows a space, e.g.
			// "Storage" with index 2 gives "Storage 2".
			string name = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;
			if (!scene.IsStorageNameUnique(storage, name))
			{
				// Each clash retries with the next index, so if "Storage" and "Storage 1" are
				// taken, index 0 ends at "Storage 2"; recursion depth grows with consecutive
				// clashes.
				++index;
				return PGWStorage.GetUniqueName(scene, storage, baseName, index);
			}
			return name;
		}

		/// <summary>This function returns an unique name</summary>
		static public string GetUniqueName(ELDENIA.Arena3D.Design.Scene scene, string baseName, int index)
		{
			return GetUniqueName(scene, null, baseName, index);
		}

		#region Properties

		[Category("Basic")]
		[TypeConverter(typeof(StorageNamePropertyConverter))]
		public override string Name
		{
			get { return base.SceneNodeData.Name; }
			set { base.Name = value; }
		}

		#endregion

	}
}
