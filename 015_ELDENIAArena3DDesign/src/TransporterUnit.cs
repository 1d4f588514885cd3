/*
 * Describes a simulation scene node whose drawable elements come from its owning Transporter.
 * ToArray gathers every non-null mesh from the owner's template states, then appends the ride
 * point's elements. SimIndex overrides the base only to forward to it.
 */
using System.Collections.Generic;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	public class TransporterUnit : SimSceneNode
	{
		public const string IdPrefix = "4D";
		private static readonly TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}

		static TransporterUnit()
		{
			m_TypeProperties = GetTypeProperties(typeof(TransporterUnit), IdPrefix);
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
				return "TransporterUnit";
			}
		}
		/// <summary>
		/// Integer value representing the numeric identifier used in the simulation.
		/// </summary>
		public override int SimIndex { get { return base.SimIndex; } set { base.SimIndex = value; } }

		public override ISceneElement[] ToArray()
		{
			// The owner must be a Transporter: any other owner type makes this cast throw. A null
			// owner instead fails on the Template access below.
			Transporter transporter  = (Transporter)this.Owner;
			List<ISceneElement> seList = new List<ISceneElement>();
			foreach (SceneNodeState nodeState in  transporter.Template.States)
			{
				if (nodeState.Mesh != null )
				{
					seList.Add(nodeState.Mesh);
				}
			}
			if (transporter.RidePoint != null)
			{
				seList.AddRange(transporter.RidePoint.ToArray());
			}
			// This returns null, not an empty array, when there are neither meshes nor ride point
			// elements.
			return ( seList.Count > 0 ) ? seList.ToArray() : null;
		}
	}
}
