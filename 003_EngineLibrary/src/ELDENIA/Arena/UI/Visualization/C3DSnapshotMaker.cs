/*
 * Wraps an unmanaged Irrlicht device that loads meshes from a file path or from a CStreamObject
 * and reports on them: snapshot bitmaps, polygon counts, sizes, scales, bounding box edges and
 * unit types. The public overloads fill in defaults and forward to overloads that take an
 * IAnimatedMesh pointer. Path-based methods pass the loaded mesh to ClearMesh once the result is
 * taken. Multiaction runs several of these queries in one call, chosen by a bitmask. A null device
 * means the engine is not initialized, and Dispose or DestroyInstance hand cleanup to
 * ReleaseResources.
 */
using cmn = ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

using irr;
using irr.io;
using irr.scene;
using irr.video;

using cc=ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
	/// <summary>
	/// used to take Mesh file snapshots
	/// </summary>
	public unsafe partial class C3DSnapshotMaker : IDisposable
	{
        /// <summary>
        /// Loads the mesh from the stream, counts its polygons, then clears the mesh. It returns 0
        /// when there is no device and -1 when the stream yields no mesh, so a caller can tell a
        /// missing engine from an unreadable mesh.
        /// </summary>
        public int GetMeshPolygonCount(CStreamObject stream)
        {
            if (device == null)
                return 0;
            int count;

            IAnimatedMesh* mesh = GetStreamMesh(stream);
            if (mesh == null)
                return -1;
            count = GetMeshPolygonCount(mesh);
            // The count is read before ClearMesh, because the pointer must not be used after the
            // mesh is cleared.
            ClearMesh(mesh, true);
            return count;
        }
        #region Mesh Polygon Count
        /// <summary>
        /// returns count of polygon in a mesh
        /// </summary>
        public int GetMeshPolygonCount(string path)
        {
            if (device == null)
                return 0;
            int count;

            IAnimatedMesh* mesh = GetMeshFromPath(path);
            if (mesh == null)
                return -1;
            count = GetMeshPolygonCount(mesh);            
            ClearMesh(mesh, true);
			return count;
        }
		#endregion

        /// <summary>
        /// Multiaction sets this to false while it runs its queries and back to true before the
        /// dependency step and the final cleanup. It is instance state, so its value after any call
        /// is always true once Multiaction has finished.
        /// </summary>
        protected bool bRemoveMesh;

        #region Protected Members
        protected unsafe HWND__* engineWindowHWND;
        protected unsafe ISceneManager* sceneManager;

        protected unsafe IVideoDriver* videoDriver;
        // All Irrlicht functions operate by invoking methods within an unmanaged irrlicht device.
        protected unsafe IrrlichtDevice* device;

        protected unsafe ICameraSceneNode* camera;
        protected float widthOfViewVolume;
        protected unsafe ILightSceneNode* light;
        protected unsafe ILightSceneNode* light1;

        /// <summary>
        /// Shortcut that always passes true as the second ClearMesh argument, which matches every
        /// other ClearMesh call in this class.
        /// </summary>
        protected void ClearMesh(IAnimatedMesh* mesh)
        {
            ClearMesh(mesh, true);
        }

        #endregion

        protected Dictionary<string, IntPtr> meshMap;

        #region Textures Members
        /// <summary>
        /// Use the CTextureHolder class to accept Initializing Raw Texture Data types
        /// </summary>
        protected unsafe CTextureHolder* Textures;

        /// <summary>
        /// Allocated space in the Textures array
        /// </summary>
        protected int allocatedTextures;

        /// <summary>
        /// Used Space in the Textures array
        /// </summary>
        protected int usedTextures;
        #endregion

        #region Snapshot Method Overloads
        /// <summary>
        /// Makes snapshot with default camera position (EnumSMCameraPosition.Front)
        /// </summary>
        /// <param name="path">mesh path</param>
        /// <param name="position">mesh position</param>
        /// <param name="rotation">mesh rotation</param>
        public System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation)
        {
            // Uses defaults of 200 by 200 pixels, frame 0 and scale 100. The seven-argument
            // overload then adds a front camera and a gray background, with no reference cross.
            return MakeMeshSnapshot(path, position, rotation, 200, 200, 0, 100);
        }
        public System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation, int frame)
        {
            return MakeMeshSnapshot(path, position, rotation, 200, 200, frame, 100);
        }
        public System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation, int width, int height)
		{
            return MakeMeshSnapshot(path, position, rotation, width, height, 0, 100);
		}
        public System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation, int width, int height, int frame)
        {
            return MakeMeshSnapshot(path, position, rotation, width, height, frame, 100);
        }
        /// <summary>
        /// Every short path overload ends here. The mesh is loaded by path and drawn with an opaque
        /// ARGB (255,128,128,128) background, the Front camera and no reference cross. It is
        /// cleared after the bitmap is made.
        /// </summary>
        public unsafe System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation, int width, int height, int frame, double scale)
        {
            IAnimatedMesh* mesh;
            // set Background to gray
            ValueType BackgroundColor = Color.FromArgb(255, 128, 128, 128);
            mesh = GetMeshFromPath(path);
            Bitmap bmp = MakeMeshSnapshot(mesh, position, rotation, width, height, frame, scale, EnumSMCameraPosition.Front, BackgroundColor, false);
            ClearMesh(mesh, true);
            return bmp;
        }
        /// <summary>
        /// Unlike the path overloads, this one turns the reference cross on and does not call
        /// ClearMesh on the mesh it got from the stream.
        /// </summary>
        public System.Drawing.Bitmap MakeMeshSnapshot(CStreamObject stream, cc.Vector position, cc.Vector rotation, int width, int height, int frame, double scale, EnumSMCameraPosition camPos, ValueType backColor)
        {
            IAnimatedMesh* mesh = GetStreamMesh(stream);
            return MakeMeshSnapshot(mesh, position, rotation, width, height, frame, scale, camPos, backColor, true);
        }
        /// <summary>
        /// Path variant with a caller-chosen camera and background. The reference cross is always
        /// off, and the mesh is cleared after rendering.
        /// </summary>
        public unsafe System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation, int width, int height, int frame, double scale, EnumSMCameraPosition camPos, ValueType backColor)
        {
            IAnimatedMesh* mesh;
            mesh = GetMeshFromPath(path);
            Bitmap bmp = MakeMeshSnapshot(mesh, position, rotation, width, height, frame, scale, camPos, backColor, false);
            ClearMesh(mesh, true);
            return bmp;
        }
        /// <summary>
        /// Make Snapshot for mesh located at 'path'
        /// </summary>
        /// <param name="path">mesh path</param>
        /// <param name="position">mesh position</param>
        /// <param name="rotation">mesh rotation</param>
        /// <param name="width">snapshot width</param>
        /// <param name="height">snapshot height</param>
        /// <param name="frame">mesh frame number</param>
        /// <param name="scale">mesh scale</param>
        /// <param name="camPos">Camera Position</param>
        /// <param name="backColor">Background Color</param>
        /// <returns>Snapshot Raw Bitmap</returns>
        public unsafe System.Drawing.Bitmap MakeMeshSnapshot(string path, cc.Vector position, cc.Vector rotation, int width, int height, int frame, double scale, EnumSMCameraPosition camPos, ValueType backColor, bool ShowReferenceCross)
        {
            IAnimatedMesh* mesh;
            mesh = GetMeshFromPath(path);            
            Bitmap bmp = MakeMeshSnapshot(mesh, position, rotation, width, height, frame, scale, camPos, backColor, ShowReferenceCross);
			ClearMesh(mesh, true);
			return bmp;
		}

		/// <summary>
		/// Stream variant with an explicit reference-cross flag. Like the other stream overloads,
		/// it leaves the mesh from GetStreamMesh uncleared.
		/// </summary>
		public unsafe System.Drawing.Bitmap MakeMeshSnapshot(cmn.StreamConversions.CStreamObject mesh,
			cc.Vector position, cc.Vector rotation, int width, int height, int frame, double scale, EnumSMCameraPosition camPos, ValueType backColor, bool ShowReferenceCross)
		{
			IAnimatedMesh* sm = GetStreamMesh(mesh);

			return MakeMeshSnapshot(sm, position, rotation, width, height, frame, scale, camPos, backColor, ShowReferenceCross);
		}
		#endregion

		#region GetMeshScale Overloads
		/// <summary>
		/// Returns 0 before touching the stream when there is no device. Otherwise the scale comes
		/// from the pointer overload, using the requested size, rotation and frame.
		/// </summary>
		public unsafe double GetMeshScale(CStreamObject stream, cc.Vector size, cc.Vector rotation, int frame)
		{
            if (device == null)
				return 0;

			IAnimatedMesh* mesh = GetStreamMesh(stream);
			return GetMeshScale(mesh, size, rotation, frame);
		}
		#endregion

		#region GetMeshSize Overloads
		/// <summary>
		/// returs mesh size or null in case of error
		/// </summary>
		public unsafe cc.Vector GetMeshSize(CStreamObject stream, double scale, cc.Vector rotation, int frame)
		{
			// No device check is made here. The pointer overload receives whatever GetStreamMesh
			// returns.
			IAnimatedMesh* mesh = GetStreamMesh(stream);
			return GetMeshSize(mesh, scale, rotation, frame);
		}
		#endregion

        #region GetMeshBoundingBoxEdges Overloads
        /// <summary>
        /// The result travels through the ref arguments. The bool return comes straight from the
        /// pointer overload.
        /// </summary>
        public unsafe bool GetMeshBoundingBoxEdges(ref cc.Vector MinEdge, ref cc.Vector MaxEdge, CStreamObject stream, double scale, cc.Vector rotation, int frame)
        {
            IAnimatedMesh* mesh = GetStreamMesh(stream);
            return GetMeshBoundingBoxEdges(ref MinEdge, ref MaxEdge, mesh, scale, rotation, frame);
        }
        #endregion

        /// <summary>
        /// Gets a value indiciating whether the Snapshot engine has been initialized and is ready to be used.
        /// </summary>
        public unsafe bool Initialized
        {
            // True only while the unmanaged device pointer is set.
            get { return (device != null); }
        }

		/// <summary>
		/// Releases resources now and suppresses finalization, because the cleanup has already run.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		#region GetUnitType Overloads
		/// <summary>
		/// Always reports feet, whatever the stream holds.
		/// </summary>
		public cc.UnitType GetUnitType(CStreamObject stream)
		{
			return cc.UnitType.Feet;
		}
		#endregion

		#region Multiaction
		/// <summary>
		/// Each requested result is filled only when its mask bit is set. The bits are tested
		/// independently, so several queries can run in one call. For example, mask = Thumbnail |
		/// Size with a path renders the snapshot, then measures the size, then clears the path mesh
		/// at the end. If both path and stream are set, an empty result is returned and nothing is
		/// computed.
		/// </summary>
		public unsafe MultiactionResults Multiaction(MultiactionParams @params)
		{
            bRemoveMesh = false;

			MultiactionResults res = new MultiactionResults();
			int @mask = @params.mask;
            string path;
			path = @params.path;
			if (path != null && @params.stream != null)
				return res; //only allow path or stream but not both

			// A path takes precedence over a stream in every block that accepts both, except the
			// polygon count.
			if ((mask & (int)MultiactionParams.Masks.Thumbnail) > 0)
			{
				if (path != null)
					res.Thumbnail = MakeMeshSnapshot(path, @params.positionForThumbnail, @params.rotationForThumbnail, @params.width, @params.height, @params.frameForThumbnail, (double)@params.zoomForThumbnail, @params.cameraPosition, @params.backColor, @params.bShowReferenceCross);
				else if (@params.stream != null)
					res.Thumbnail = MakeMeshSnapshot(@params.stream, @params.positionForThumbnail, @params.rotationForThumbnail, @params.width, @params.height, @params.frameForThumbnail, (double)@params.zoomForThumbnail, @params.cameraPosition, @params.backColor, @params.bShowReferenceCross);
			}
			if ((mask & (int)MultiactionParams.Masks.Size) > 0)
			{
				path = @params.path;
				if (path != null) 
					res.Size = GetMeshSize(path, @params.scaleForSize, @params.rotationForSize, @params.frameForSize);
				else if (@params.stream != null) 
					res.Size = GetMeshSize(@params.stream, @params.scaleForSize, @params.rotationForSize, @params.frameForSize);
			}
			// The frame count is always asked for by path, even when only a stream was supplied.
			if ( (mask & (int)MultiactionParams.Masks.FrameCount) > 0)
			{
                res.FramesCount = GetMeshFramesCount(@params.path);
			}
            // Here the stream is tried first. The path is used when there is no stream and the
            // path is not the empty string.
            if ((mask & (int)MultiactionParams.Masks.PolygonCount) > 0)
            {
                if (@params.stream != null)
                    res.PolygonCount = GetMeshPolygonCount(@params.stream);
                else if (@params.path != string.Empty)
                    res.PolygonCount = GetMeshPolygonCount(@params.path);
            }
			if ( (mask & (int)MultiactionParams.Masks.MeshUnit) > 0)
			{
				path = @params.path;
				if (path != null)
					res.Units = GetUnitType(path);

                else if (@params.stream != null)
					res.Units = GetUnitType(@params.stream);
			}
			if ((mask & (int)MultiactionParams.Masks.Scale) > 0)
			{
				path = @params.path;
				if (path != null)
					res.scale = GetMeshScale(path, @params.sizeForScale, @params.rotationForScale, @params.frameForScale);

				else if (@params.stream != null)
					res.scale = GetMeshScale(@params.stream, @params.sizeForScale, @params.rotationForScale, @params.frameForScale);

			}

            // Restored before the dependency step, so that GetMeshDependencies and the final
            // cleanup run with it set to true.
            bRemoveMesh = true;
			if ((mask & (int)MultiactionParams.Masks.DependentFiles) > 0)
			{
                res.Dependencies = GetMeshDependencies(@params.path);
            }

			// The path mesh is fetched once more after all queries so that it can be passed to
			// ClearMesh. A stream-only call skips this block.
			path = @params.path;
			if (path != null) // clean up because the stream is managed outside
			{
				IAnimatedMesh* mesh = GetMeshFromPath(path);
				ClearMesh(mesh, true);
			}
			return res;
		}
		#endregion

		#region IDisposable Implementation
		/// <summary>
		/// The attribute lets this method catch corrupted-state exceptions, such as access
		/// violations from native code, under the .NET Framework. Both branches call
		/// ReleaseResources, so the disposing flag does not change what happens.
		/// </summary>
		[System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose(bool disposing)
		{
			if (disposing)
			{
				ReleaseResources();
			}
			else
			{
				ReleaseResources();
			}
		}
		#endregion

		/// <summary>
		/// Runs the same ReleaseResources call as Dispose.
		/// </summary>
		private void DestroyInstance() // Destructor Method
		{
			ReleaseResources();
		}

        /// <summary>
        /// A public stream field; the code shown here never reads or writes it.
        /// </summary>
        public FileStream log_fs;

        public int log_cnt; // for debuging
	}


}
