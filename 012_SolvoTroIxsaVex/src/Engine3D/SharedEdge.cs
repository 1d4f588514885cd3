namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for SharedEdge.
	/// </summary>
	public struct SharedEdge
	{
		/// <summary>
		/// Get/set the value of the designated edge.
		/// </summary>
		public bool this[Edge edge]
		{
			get
			{
				int edgeID = (int)edge;

				// Each Edge value maps to one bit; Edge values must stay below 16 to fit in the
				// ushort.
				return (this.bits & (1 << edgeID)) != 0;
			}
			set
			{
				int edgeID = (int)edge;

				if (value)
					this.bits |= (ushort)(1 << edgeID);
				else
					this.bits &= (ushort)~(1 << edgeID);
			}
		}

		private ushort bits;
	}
}
