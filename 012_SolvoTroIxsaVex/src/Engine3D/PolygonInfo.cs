using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	#region PolygonInfo 3D innerclass Structure

	/// <summary>
	/// Structure representing information about an individual polygon.
	/// </summary>
	public struct PolygonInfo
	{
		#region struct PolygonInfo - Variable Declarations

		/// <summary>
		/// Description is not available
		/// </summary>
		private byte[] propEdgeIDs;

		/// <summary>
		/// Description is not available
		/// </summary>
		private float propZOrderDotP;

		/// <summary>
		/// Description is not available
		/// </summary>
		private float propZOrderDSq;

		/// <summary>
		/// Description is not available
		/// </summary>
		private Surface propSurface;

		/// <summary>
		/// Description is not available
		/// </summary>
		private bool propIncludeExterior;

		/// <summary>
		/// Description is not available
		/// </summary>
		private bool propIncludeInterior;

		/// <summary>
		/// Description is not available
		/// </summary>
		private System.Drawing.Color propColorExterior;

		/// <summary>
		/// Description is not available
		/// </summary>
		private System.Drawing.Color propColorInterior;
		#endregion Canvas3D.PolygonInfo - Variable Declarations

		#region struct - Property Definitions

		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public byte[] EdgeIds
		{
			get { return(propEdgeIDs); }
			set { propEdgeIDs = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public float ZOrderDotP
		{
			get { return(propZOrderDotP); }
			set { propZOrderDotP = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public float ZOrderDSquared
		{
			get { return(propZOrderDSq); }
			set { propZOrderDSq = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public Surface Surface
		{
			get { return(propSurface); }
			set { propSurface = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public bool IncludeExterior
		{
			get { return(propIncludeExterior); }
			set { propIncludeExterior = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public bool IncludeInterior
		{
			get { return(propIncludeInterior); }
			set { propIncludeInterior = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public System.Drawing.Color ColorExterior
		{
			get { return(propColorExterior); }
			set { propColorExterior = value; }
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		/// <value>Description is not available</value>
		public System.Drawing.Color ColorInterior
		{
			get { return(propColorInterior); }
			set { propColorInterior = value; }
		}

		#endregion struct Definitions

		#region struct PolygonInfo - Normal Methods

		/// <summary>
		/// Description is not available
		/// </summary>
		public bool IsFacingAway()
		{
			// A positive dot product counts as facing away. Exactly 0 is neither facing away nor
			// facing towards.
			bool r = (this.ZOrderDotP>0) ? true : false;
			return(r);
		}


		/// <summary>
		/// Description is not available
		/// </summary>
		public bool IsFacingTowards()
		{
			// Strictly negative values count as facing towards.
			bool r = (this.ZOrderDotP<0) ? true : false;
			return(r);
		}
		#endregion Canvas3D.PolygonInfo - Normal Methods
	}
	#endregion
}
