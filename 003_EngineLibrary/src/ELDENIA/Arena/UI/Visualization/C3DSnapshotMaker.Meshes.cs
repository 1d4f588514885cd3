using ELDENIA.Arena.UI.Visualization.StreamConversions;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

using irr;
using irr.core;
using irr.io;
using irr.scene;
using irr.video;

using cc=ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
	/// <summary>
	/// Set-up of the snapshot engine, mesh loading and release, and the per-mesh measurements the
	/// public overloads delegate to.
	/// </summary>
	public unsafe partial class C3DSnapshotMaker
	{
		/// <summary>
		/// Creates the engine device (no window of its own, 200x200 frame), its camera and two lights.
		/// </summary>
		public C3DSnapshotMaker()
		{
			meshMap = new Dictionary<string, IntPtr>();
			bRemoveMesh = true;
			device = Irrlicht.createDevice(E_DRIVER_TYPE.EDT_NULL, new dimension2du(200, 200));
			if (device == null)
				return;
			sceneManager = device->getSceneManager();
			videoDriver = device->getVideoDriver();
			camera = sceneManager->addCameraSceneNode(new vector3df(0, -100, 0), new vector3df(0, 0, 0));
			widthOfViewVolume = 100;
			light = sceneManager->addLightSceneNode(new vector3df(-4000, 2000, 4000), 6500);
			light1 = sceneManager->addLightSceneNode(new vector3df(2000, -4000, 4000), 6500);
		}

		~C3DSnapshotMaker()
		{
			Dispose(false);
		}

		/// <summary>
		/// Releases the loaded meshes, the camera, the lights and the device; the maker has no device afterwards.
		/// </summary>
		protected void ReleaseResources()
		{
			if (device == null)
				return;
			foreach (IntPtr mesh in meshMap.Values)
				sceneManager->removeMesh((IAnimatedMesh*)mesh);
			meshMap.Clear();
			sceneManager->removeNode(camera);
			sceneManager->removeNode(light);
			sceneManager->removeNode(light1);
			device->drop();
			device = null;
			sceneManager = null;
			videoDriver = null;
			camera = null;
			light = null;
			light1 = null;
		}

		#region Mesh Loading
		/// <summary>
		/// Loads the mesh of a file, or returns the one already loaded from it; null without a device or when it does not load.
		/// </summary>
		protected IAnimatedMesh* GetMeshFromPath(string path)
		{
			if (device == null || string.IsNullOrEmpty(path))
				return null;
			IntPtr loaded;
			if (meshMap.TryGetValue(path, out loaded))
				return (IAnimatedMesh*)loaded;
			IAnimatedMesh* mesh = sceneManager->getMesh(path);
			if (mesh != null)
				meshMap[path] = (IntPtr)mesh;
			return mesh;
		}

		/// <summary>
		/// Loads the mesh held by a stream object (read from its start), or returns the one already
		/// loaded under its file name.
		/// </summary>
		protected IAnimatedMesh* GetStreamMesh(CStreamObject stream)
		{
			if (device == null || stream == null || stream.StreamData == null)
				return null;
			IntPtr loaded;
			if (stream.FileName != null && meshMap.TryGetValue(stream.FileName, out loaded))
				return (IAnimatedMesh*)loaded;

			MemoryStream data = new MemoryStream();
			if (stream.StreamData.CanSeek)
				stream.StreamData.Position = 0;
			stream.StreamData.CopyTo(data);
			byte[] bytes = data.ToArray();
			if (bytes.Length == 0)
				return null;

			IAnimatedMesh* mesh;
			fixed (byte* memory = bytes)
			{
				IReadFile* file = device->getFileSystem()->createMemoryReadFile(memory, bytes.Length, stream.FileName, false);
				mesh = sceneManager->getMesh(file);
				file->drop();
			}
			if (mesh != null && stream.FileName != null)
				meshMap[stream.FileName] = (IntPtr)mesh;
			return mesh;
		}

		/// <summary>
		/// Unloads a mesh; while Multiaction runs its steps (bRemoveMesh false) the mesh stays loaded for the next step.
		/// </summary>
		protected void ClearMesh(IAnimatedMesh* mesh, bool remove)
		{
			if (mesh == null || device == null || !remove || !bRemoveMesh)
				return;
			string key = null;
			foreach (KeyValuePair<string, IntPtr> pair in meshMap)
				if (pair.Value == (IntPtr)mesh)
					key = pair.Key;
			if (key != null)
				meshMap.Remove(key);
			sceneManager->removeMesh(mesh);
		}
		#endregion

		#region Mesh Measurements
		protected int GetMeshPolygonCount(IAnimatedMesh* mesh)
		{
			IMesh* frame = mesh->getMesh(0);
			int count = 0;
			for (uint i = 0; i < frame->getMeshBufferCount(); i++)
				count += (int)(frame->getMeshBuffer(i)->getIndexCount() / 3);
			return count;
		}

		/// <summary>
		/// Box of the mesh at a frame, turned by rotation (degrees about X, then Y, then Z) and scaled.
		/// </summary>
		protected static void GetTransformedBox(IAnimatedMesh* mesh, double scale, cc.Vector rotation, int frame, out cc.Vector min, out cc.Vector max)
		{
			aabbox3df box = mesh->getMesh(frame)->getBoundingBox();
			double rx = rotation == null ? 0 : rotation.X * Math.PI / 180;
			double ry = rotation == null ? 0 : rotation.Y * Math.PI / 180;
			double rz = rotation == null ? 0 : rotation.Z * Math.PI / 180;
			min = new cc.Vector(double.MaxValue, double.MaxValue, double.MaxValue);
			max = new cc.Vector(double.MinValue, double.MinValue, double.MinValue);
			for (int corner = 0; corner < 8; corner++)
			{
				double x = (corner & 1) == 0 ? box.MinEdge.X : box.MaxEdge.X;
				double y = (corner & 2) == 0 ? box.MinEdge.Y : box.MaxEdge.Y;
				double z = (corner & 4) == 0 ? box.MinEdge.Z : box.MaxEdge.Z;
				double t;
				t = y * Math.Cos(rx) - z * Math.Sin(rx); z = y * Math.Sin(rx) + z * Math.Cos(rx); y = t;
				t = x * Math.Cos(ry) + z * Math.Sin(ry); z = -x * Math.Sin(ry) + z * Math.Cos(ry); x = t;
				t = x * Math.Cos(rz) - y * Math.Sin(rz); y = x * Math.Sin(rz) + y * Math.Cos(rz); x = t;
				min.Set(Math.Min(min.X, x * scale), Math.Min(min.Y, y * scale), Math.Min(min.Z, z * scale));
				max.Set(Math.Max(max.X, x * scale), Math.Max(max.Y, y * scale), Math.Max(max.Z, z * scale));
			}
		}

		protected cc.Vector GetMeshSize(IAnimatedMesh* mesh, double scale, cc.Vector rotation, int frame)
		{
			if (device == null || mesh == null)
				return null;
			cc.Vector min, max;
			GetTransformedBox(mesh, scale, rotation, frame, out min, out max);
			return new cc.Vector(max.X - min.X, max.Y - min.Y, max.Z - min.Z);
		}

		public cc.Vector GetMeshSize(string path, double scale, cc.Vector rotation, int frame)
		{
			IAnimatedMesh* mesh = GetMeshFromPath(path);
			cc.Vector size = GetMeshSize(mesh, scale, rotation, frame);
			ClearMesh(mesh, true);
			return size;
		}

		/// <summary>
		/// Scale that fits the turned mesh into size (the smallest ratio over the axes the size gives);
		/// 0 without a device, -1 when there is no mesh.
		/// </summary>
		protected double GetMeshScale(IAnimatedMesh* mesh, cc.Vector size, cc.Vector rotation, int frame)
		{
			if (device == null)
				return 0;
			if (mesh == null)
				return -1;
			cc.Vector extent = GetMeshSize(mesh, 1, rotation, frame);
			double scale = 0;
			double[] wanted = { size.X, size.Y, size.Z };
			double[] have = { extent.X, extent.Y, extent.Z };
			for (int i = 0; i < 3; i++)
			{
				if (wanted[i] > 0 && have[i] > 0 && (scale == 0 || wanted[i] / have[i] < scale))
					scale = wanted[i] / have[i];
			}
			return scale;
		}

		public double GetMeshScale(string path, cc.Vector size, cc.Vector rotation, int frame)
		{
			if (device == null)
				return 0;
			IAnimatedMesh* mesh = GetMeshFromPath(path);
			double scale = GetMeshScale(mesh, size, rotation, frame);
			ClearMesh(mesh, true);
			return scale;
		}

		protected bool GetMeshBoundingBoxEdges(ref cc.Vector MinEdge, ref cc.Vector MaxEdge, IAnimatedMesh* mesh, double scale, cc.Vector rotation, int frame)
		{
			if (device == null || mesh == null)
				return false;
			GetTransformedBox(mesh, scale, rotation, frame, out MinEdge, out MaxEdge);
			return true;
		}

		public bool GetMeshBoundingBoxEdges(ref cc.Vector MinEdge, ref cc.Vector MaxEdge, string path, double scale, cc.Vector rotation, int frame)
		{
			IAnimatedMesh* mesh = GetMeshFromPath(path);
			bool found = GetMeshBoundingBoxEdges(ref MinEdge, ref MaxEdge, mesh, scale, rotation, frame);
			ClearMesh(mesh, true);
			return found;
		}

		/// <summary>
		/// Number of animation frames; 0 without a device, -1 when the mesh does not load.
		/// </summary>
		public int GetMeshFramesCount(string path)
		{
			if (device == null)
				return 0;
			IAnimatedMesh* mesh = GetMeshFromPath(path);
			if (mesh == null)
				return -1;
			int count = (int)mesh->getFrameCount();
			ClearMesh(mesh, true);
			return count;
		}

		/// <summary>
		/// Files the mesh needs besides itself (material libraries, textures); null when it does not load.
		/// </summary>
		public List<string> GetMeshDependencies(string path)
		{
			IAnimatedMesh* mesh = GetMeshFromPath(path);
			if (mesh == null)
				return null;
			List<string> files = new List<string>(mesh->getDependentFiles());
			ClearMesh(mesh, true);
			return files;
		}

		public cc.UnitType GetUnitType(string path)
		{
			return cc.UnitType.Feet;
		}
		#endregion

		#region Snapshot
		/// <summary>
		/// Renders the mesh into a width x height image over backColor (a Color), seen from camPos;
		/// null without a device or mesh.
		/// </summary>
		protected Bitmap MakeMeshSnapshot(IAnimatedMesh* mesh, cc.Vector position, cc.Vector rotation, int width, int height, int frame, double scale, EnumSMCameraPosition camPos, ValueType backColor, bool ShowReferenceCross)
		{
			if (device == null || mesh == null || width <= 0 || height <= 0)
				return null;

			// camera on the mesh box: in front of it, or in front, below and to the left
			cc.Vector min, max;
			GetTransformedBox(mesh, 1, rotation, frame, out min, out max);
			float cx = (float)((min.X + max.X) / 2 + (position == null ? 0 : position.X));
			float cy = (float)((min.Y + max.Y) / 2 + (position == null ? 0 : position.Y));
			float cz = (float)((min.Z + max.Z) / 2 + (position == null ? 0 : position.Z));
			float distance = (float)Math.Max(1, Math.Max(max.X - min.X, Math.Max(max.Y - min.Y, max.Z - min.Z)) * 2);
			camera->Target = new vector3df(cx, cy, cz);
			if (camPos == EnumSMCameraPosition.fbl)
				camera->Position = new vector3df(cx - distance, cy - distance, cz - distance);
			else
				camera->Position = new vector3df(cx, cy - distance, cz);
			widthOfViewVolume = (float)(distance / 2 * 100 / (scale > 0 ? scale : 100));

			Color back = backColor is Color ? (Color)backColor : Color.Gray;
			videoDriver->OnResize(new dimension2du((uint)width, (uint)height));
			videoDriver->beginScene(true, true, new SColor(back.A, back.R, back.G, back.B));
			sceneManager->drawAll();
			if (ShowReferenceCross)
			{
				SColor red = new SColor(255, 255, 0, 0);
				videoDriver->draw2DLine(width / 2 - width / 10, height / 2, width / 2 + width / 10, height / 2, red);
				videoDriver->draw2DLine(width / 2, height / 2 - height / 10, width / 2, height / 2 + height / 10, red);
			}
			videoDriver->endScene();

			Bitmap bmp = new Bitmap(width, height, PixelFormat.Format32bppArgb);
			BitmapData bits = bmp.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
			videoDriver->copyScreenTo((void*)bits.Scan0, bits.Stride);
			bmp.UnlockBits(bits);
			return bmp;
		}
		#endregion
	}
}
