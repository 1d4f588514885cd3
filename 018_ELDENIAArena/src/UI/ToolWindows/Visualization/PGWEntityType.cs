using System;
using System.ComponentModel;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.Logic;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
	// <summary>
	// Base pgw component for EntityType. Additional custom PGWs can be applied to this
	// base component.
	// This class handles anything related to the EntityType.
	// The control is the PGW for the entity type properties.
	// </summary>
	[PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWEntityType")]
	[PropertyWrapperClassAttribute("ELDENIA.Arena3D.Design.Entity")]
	public class PGWEntityType : PGWAnimatedObject
	{
		public PGWEntityType(BCEntityType bcObj, bool readOnly):base (bcObj, readOnly)
		{
		}

		[Browsable(false)]
		public override string HelpTopic
		{
			get
			{
				return "Entity_Picture.htm";
			}
		}

		/// <summary>
		/// Hides the base Data property with the Entity type. It is null if the underlying data is
		/// not an Entity.
		/// </summary>
		[Browsable(false)]
		public Entity Data
		{
			get
			{
				return m_BCBaseObject.UnderlyingData as Entity;
			}
		}

		/// <summary>
		/// The path depends on the entity's current position in scene.EntityTypes, matched by ID.
		/// Returns null when the entity is not in the list.
		/// </summary>
		public override ActionHistoryPath GetRootPath()
		{
			Scene scene = (Scene)Data.Owner;
			Entity obj;

			string myId = Data.ID;

			for (int i = 0; i < scene.EntityTypes.Count; i++)
			{
				obj = scene.EntityTypes[i];
				if (myId == obj.ID)
				{
					return GetRootPath(i);
				}
			}

			return null;
		}

		#region Properties

		#region Basic

		[TypeConverter(typeof(EntityNamePropertyConverter))]
		[Category("Basic")]
		public override string Name
		{
			get
			{
				return SceneNodeData.Name;
			}
			set
			{
				// Delegates to the base setter so the blank check, unique naming and undo
				// recording still apply. This override only adds the type converter.
				base.Name = value;
			}
		}

		#endregion

		#endregion

		#region Path Methods

		public static ActionHistoryPath GetRootPath(int collectionIndex)
		{
			ActionHistoryPath result = new ActionHistoryPath("Entity");
			// For example, index 2 gives the path "Entity" followed by "2".
			result.SetNext(new ActionHistoryPath(collectionIndex.ToString()));

			return result;
		}

		#endregion

		#region Overrides

		protected override string GetUniqueName(String baseName, int index)
		{
			Scene scene = (Scene)Data.Owner;

			return GetUniqueName(scene, this.Data, baseName, index);
		}

		static string GetUniqueName(Scene scene, Entity entity, String baseName, int index)
		{
			// Index 0 tries the bare name first. For example, if "Part" and "Part 1" are taken,
			// the result is "Part 2".
			string name = (index > 0) ? String.Format("{0} {1}", baseName, index) : baseName;

			if (!scene.IsEntityNameUnique(entity, name))
			{
				index++;
				// Recurses once for each name that is already taken.
				return GetUniqueName(scene, entity, baseName, index);
			}

			return name;
		}

		/// <summary>
		/// Gets a unique name for an entity type.
		/// </summary>
		/// <param name="scene">The scene.</param>
		/// <param name="baseName">The base name.</param>
		/// <param name="index">The index to use while making the name unique.</param>
		/// <returns></returns>
		public static string GetUniqueName(Scene scene, String baseName, int index)
		{
			// Passes a null entity to IsEntityNameUnique.
			return GetUniqueName(scene, null, baseName, index);
		}

		#endregion
	}
}
