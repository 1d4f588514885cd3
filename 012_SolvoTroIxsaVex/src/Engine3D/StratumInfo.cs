using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Endapsulates information pertaining to rendering stratum stacks.
	/// </summary>
	internal class StratumInfo
	{
		/// <summary>
		/// 255 marks a stratum as not counted; a real stratum ID therefore has to lie between 0 and
		/// 254.
		/// </summary>
		internal const byte StratumIdIgnored = 255;

		internal Pt3D VertexLog0;
		internal Pt3D VertexLog1;
		internal Pt3D VertexLog2;
		internal Pt3D VertexLog3;

		internal PointF VertexView0;
		internal PointF VertexView1;
		internal PointF VertexView2;
		internal PointF VertexView3;

		private Object propOwner;
		public Object Owner
		{
			get
			{
				return this.propOwner;
			}
			set
			{
				this.propOwner = value;
			}
		}

		private byte propStratumID;
		public byte StratumID
		{
			get
			{
				return this.propStratumID;
			}
			set
			{
				this.propStratumID = value;
			}
		}

		/// <summary>
		/// Default constructor.
		/// </summary>
		public StratumInfo()
		{
			this.StratumID = (byte)StratumInfo.StratumIdIgnored;
		}

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="stratumID">Occurs along the y-axis of the stratumstack3d.</param>
		public StratumInfo(int stratumID)
		{
			// The cast keeps only the low 8 bits, so 256 becomes 0 and 255 matches
			// StratumIdIgnored.
			this.StratumID = (byte)stratumID;
		}
	}
}
