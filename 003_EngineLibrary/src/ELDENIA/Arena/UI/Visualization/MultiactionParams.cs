using System;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization.StreamConversions;

using cc=ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
	/// <summary>
	/// Request of C3DSnapshotMaker.Multiaction: a mesh (path or stream, not both), the steps to run
	/// (mask of Masks flags) and the parameters of each step.
	/// </summary>
	public class MultiactionParams
	{
		/// <summary>
		/// Steps of Multiaction; any combination may be set in mask.
		/// </summary>
		[Flags]
		public enum Masks
		{
			Thumbnail = 0x1,
			FrameCount = 0x2,
			DependentFiles = 0x4,
			Size = 0x8,
			PolygonCount = 0x10,
			Scale = 0x20,
			MeshUnit = 0x1000,
		}

		public int mask;

		public string path;
		public CStreamObject stream;

		// thumbnail
		public cc.Vector positionForThumbnail = new cc.Vector();
		public cc.Vector rotationForThumbnail = new cc.Vector();
		public int width = 200;
		public int height = 200;
		public int frameForThumbnail;
		public double zoomForThumbnail = 100;
		public double scaleForThumbnail = 1;
		public cc.EnumSMCameraPosition cameraPosition = cc.EnumSMCameraPosition.Front;
		public Color backColor = Color.FromArgb(255, 128, 128, 128);
		public bool bShowReferenceCross;

		// size
		public double scaleForSize = 1;
		public cc.Vector rotationForSize = new cc.Vector();
		public int frameForSize;

		// scale
		public cc.Vector sizeForScale = new cc.Vector();
		public cc.Vector rotationForScale = new cc.Vector();
		public int frameForScale;
	}
}
