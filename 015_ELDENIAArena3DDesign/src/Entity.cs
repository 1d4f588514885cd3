/*
 * Describes a scene entity whose drawable parts come from its template. ToArray walks
 * Template.States and collects every non-null Mesh. Name is overridden only to attach a
 * module-scoped uniqueness rule with value generation, and SimIndex only forwards to the base.
 */
using System.Collections.Generic;
using System.Reflection;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	public class Entity : AnimatedObject
	{
		public const string IdPrefix = "0B";
		private static readonly TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}
		
		static Entity()
		{
			m_TypeProperties = GetTypeProperties(typeof(Entity), IdPrefix);	
		}
		
		protected override TypePropertiesArray TypeProperties
		{
			get
			{
				return m_TypeProperties;
			}
		}

		protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

		public override string SubClass
		{
			get
			{
				return "Entity";
			}
		}

		[Uniqueness(Scope.Module, GenerateValue=true)]
		public override string Name { get { return base.Name; } set { base.Name = value; } }

		public override int SimIndex { get { return base.SimIndex; } set { base.SimIndex = value; } }

		public override ISceneElement[] ToArray()
		{
			List<ISceneElement> seList = new List<ISceneElement>();
			foreach (SceneNodeState nodeState in  this.Template.States)
			{
				if (nodeState.Mesh != null )
				{
					seList.Add(nodeState.Mesh);
				}
			}
			// This returns null rather than an empty array when no state has a mesh, so callers
			// must check for null. For example, three states with one mesh give a one-element
			// array.
			return ( seList.Count > 0 ) ? seList.ToArray() : null;
		}
	}
}
