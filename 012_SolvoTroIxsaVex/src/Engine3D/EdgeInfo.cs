namespace SolvoTro.IxsaVex.Engine3D
{
	#region EdgeInfo 3D innerclass Structure

	/// <summary>
	/// Structure representing information about an edge of an individual polygon.
	/// </summary>
	public struct EdgeInfo
	{

		#region struct EdgeInfo - Variable Declarations

		/// <summary>
		/// The index within the Plot3D corners array that specifies one end of the edge for the associated polygon
		/// </summary>
		internal byte VertexID1;

		/// <summary>
		/// The index within the Plot3D corners array that specifies one end of the edge for the associated polygon
		/// </summary>
		internal byte VertexID2;

		#endregion Canvas3D.EdgeInfo - Variable Declarations


		#region struct EdgeInfo - Constructors

		/// <summary>
		/// Description is not available
		/// </summary>
		public EdgeInfo(byte vertexID1, byte vertexID2)
		{
			VertexID1 = vertexID1;
			VertexID2 = vertexID2;
		}

		#endregion Canvas3D.EdgeInfo - Constructors

	}

	#endregion EdgeInfo - Canvas3D innerclass Structure
}
