namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Rect3D-components are forbidden to do any rendering directly; instead they are handed (upon request) a Rect3DSingleFile
	/// into which to dump their shapes; upon exiting this Rect3DSingleFile is processed in one (or possibly a few) operations
	/// during which shading is applied;
	/// 
	///		as an example, if 3 Rect3Ds are contending (on the basis of visibility) for a surface, Rect3DSingleFile looks like:
	///
	///		Begin
	///			PathGradient
	///				GraphicsPath
	///				GraphicsPath
	///				GraphicsPath
	///			
	///	
	/// </summary>
	public interface IRect3DSingleFile
	{
		/// <summary>
		/// Queues a Rect3D for rendering in the shared file instead of having it draw directly.
		/// </summary>
		void Add(Rect3D child);
        /// <summary>
        /// Owing to the C# compiler's inability to use default parameters, this signature
        /// includes an axisIgnore parameter;
        /// for axisIgnore = AxisOrientation.xAxis, x-translation is ignored; for axisIgnore = AxisOrientation.yAxis,
        /// y-translation is ignored; for axisIgnore = AxisOrientation.zAxis, z-translation is ignored;
        /// </summary>
		void AddRelative(Rect3D child, AxisOrientation axisIgnore);
	}

}
