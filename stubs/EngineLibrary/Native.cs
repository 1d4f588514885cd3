// Stand-in for the native 3D engine types the snapshot maker works through (device, scene manager,
// video driver, meshes, read files). No renderer is rebuilt: the "null" device keeps a frame buffer
// that is cleared to the back colour and takes 2D lines, and the mesh loader reads Wavefront OBJ
// text (vertices, faces, material libraries and their texture maps) for counts, sizes and
// dependencies. Other formats do not load (null mesh), as with a missing file.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

/// <summary>Native window handle type.</summary>
public struct HWND__
{
    public int unused;
}

/// <summary>Raw texture data handed to the engine (width, height, pixels).</summary>
public unsafe struct CTextureHolder
{
    public int width;
    public int height;
    public void* data;
}

namespace irr
{
    /// <summary>Native objects: a block of unmanaged memory holding the handle of the managed state behind it.</summary>
    internal static unsafe class NativeObjects
    {
        private static readonly Dictionary<int, object> s_objects = new Dictionary<int, object>();
        private static int s_next = 1;

        internal static T* Create<T>(object state) where T : unmanaged
        {
            T* p = (T*)Marshal.AllocHGlobal(sizeof(T));
            lock (s_objects)
            {
                *(int*)p = s_next;
                s_objects[s_next++] = state;
            }
            return p;
        }

        internal static TState Get<TState>(void* p) where TState : class
        {
            lock (s_objects)
            {
                object o;
                s_objects.TryGetValue(*(int*)p, out o);
                return o as TState;
            }
        }

        internal static void Free(void* p)
        {
            if (p == null)
                return;
            lock (s_objects)
                s_objects.Remove(*(int*)p);
            Marshal.FreeHGlobal((IntPtr)p);
        }
    }

    /// <summary>Creates engine devices.</summary>
    public static unsafe class Irrlicht
    {
        /// <summary>Creates a device; only the null driver (no rendering) is available here.</summary>
        public static IrrlichtDevice* createDevice(video.E_DRIVER_TYPE driverType, core.dimension2du windowSize)
        {
            // Only the null driver with a non-zero window size gives a device in this stub; any
            // other driver type gives null, while Irrlicht builds the software, Direct3D or OpenGL
            // drivers that are compiled in.
            if (driverType != video.E_DRIVER_TYPE.EDT_NULL || windowSize.Width == 0 || windowSize.Height == 0)
                return null;
            DeviceState state = new DeviceState();
            state.Width = (int)windowSize.Width;
            state.Height = (int)windowSize.Height;
            state.Frame = new int[state.Width * state.Height];
            IrrlichtDevice* device = NativeObjects.Create<IrrlichtDevice>(state);
            state.SceneManager = NativeObjects.Create<scene.ISceneManager>(state);
            state.Driver = NativeObjects.Create<video.IVideoDriver>(state);
            state.FileSystem = NativeObjects.Create<io.IFileSystem>(state);
            return device;
        }
    }

    internal unsafe class DeviceState
    {
        internal int Width;
        internal int Height;
        internal int[] Frame;
        internal scene.ISceneManager* SceneManager;
        internal video.IVideoDriver* Driver;
        internal io.IFileSystem* FileSystem;
        internal readonly Dictionary<string, IntPtr> MeshCache = new Dictionary<string, IntPtr>(StringComparer.OrdinalIgnoreCase);
    }

    public unsafe struct IrrlichtDevice
    {
        private int handle;

        public scene.ISceneManager* getSceneManager()
        {
            fixed (IrrlichtDevice* self = &this) return NativeObjects.Get<DeviceState>(self).SceneManager;
        }

        public video.IVideoDriver* getVideoDriver()
        {
            fixed (IrrlichtDevice* self = &this) return NativeObjects.Get<DeviceState>(self).Driver;
        }

        public io.IFileSystem* getFileSystem()
        {
            fixed (IrrlichtDevice* self = &this) return NativeObjects.Get<DeviceState>(self).FileSystem;
        }

        /// <summary>Releases the device with its scene manager, driver, file system and cached meshes.</summary>
        public void drop()
        {
            // Frees the device, its scene manager, driver, file system and cached meshes at once,
            // whatever else still points at them; Irrlicht's drop only lowers a reference count
            // and deletes the object when that count reaches zero.
            fixed (IrrlichtDevice* self = &this)
            {
                DeviceState state = NativeObjects.Get<DeviceState>(self);
                if (state == null)
                    return;
                foreach (IntPtr mesh in state.MeshCache.Values)
                    NativeObjects.Free((void*)mesh);
                state.MeshCache.Clear();
                NativeObjects.Free(state.SceneManager);
                NativeObjects.Free(state.Driver);
                NativeObjects.Free(state.FileSystem);
                NativeObjects.Free(self);
            }
        }
    }
}

namespace irr.core
{
    public struct dimension2du
    {
        public uint Width;
        public uint Height;
        public dimension2du(uint width, uint height) { Width = width; Height = height; }
    }

    public struct vector3df
    {
        public float X;
        public float Y;
        public float Z;
        public vector3df(float x, float y, float z) { X = x; Y = y; Z = z; }
    }

    public struct aabbox3df
    {
        public vector3df MinEdge;
        public vector3df MaxEdge;

        public vector3df getExtent()
        {
            return new vector3df(MaxEdge.X - MinEdge.X, MaxEdge.Y - MinEdge.Y, MaxEdge.Z - MinEdge.Z);
        }
    }
}

namespace irr.video
{
    public enum E_DRIVER_TYPE
    {
        EDT_NULL,
        EDT_SOFTWARE,
        EDT_BURNINGSVIDEO,
        EDT_DIRECT3D9,
        EDT_OPENGL,
    }

    public struct SColor
    {
        public uint color;
        public SColor(uint a, uint r, uint g, uint b) { color = (a << 24) | (r << 16) | (g << 8) | b; }
    }

    /// <summary>The null driver: a frame buffer of the window's size, cleared and drawn into by 2D lines.</summary>
    public unsafe struct IVideoDriver
    {
        private int handle;

        private DeviceState State
        {
            get { fixed (IVideoDriver* self = &this) return NativeObjects.Get<DeviceState>(self); }
        }

        /// <summary>Resizes the frame buffer.</summary>
        public void OnResize(core.dimension2du size)
        {
            DeviceState state = State;
            state.Width = (int)Math.Max(1, size.Width);
            state.Height = (int)Math.Max(1, size.Height);
            state.Frame = new int[state.Width * state.Height];
        }

        public bool beginScene(bool backBuffer, bool zBuffer, SColor color)
        {
            DeviceState state = State;
            if (backBuffer)
                for (int i = 0; i < state.Frame.Length; i++)
                    state.Frame[i] = (int)color.color;
            return true;
        }

        public bool endScene()
        {
            return true;
        }

        /// <summary>Draws a line in frame-buffer pixels.</summary>
        public void draw2DLine(int x0, int y0, int x1, int y1, SColor color)
        {
            DeviceState state = State;
            int steps = Math.Max(Math.Abs(x1 - x0), Math.Abs(y1 - y0));
            for (int i = 0; i <= steps; i++)
            {
                int x = steps == 0 ? x0 : x0 + (x1 - x0) * i / steps;
                int y = steps == 0 ? y0 : y0 + (y1 - y0) * i / steps;
                if (x >= 0 && y >= 0 && x < state.Width && y < state.Height)
                    state.Frame[y * state.Width + x] = (int)color.color;
            }
        }

        public core.dimension2du getScreenSize()
        {
            DeviceState state = State;
            return new core.dimension2du((uint)state.Width, (uint)state.Height);
        }

        /// <summary>Copies the frame buffer into 32-bit ARGB memory of the given pitch.</summary>
        public void copyScreenTo(void* target, int pitch)
        {
            DeviceState state = State;
            for (int y = 0; y < state.Height; y++)
                Marshal.Copy(state.Frame, y * state.Width, (IntPtr)((byte*)target + y * pitch), state.Width);
        }
    }
}

namespace irr.io
{
    internal class ReadFileState
    {
        internal string FileName;
        internal byte[] Data;
    }

    /// <summary>A file the engine reads from memory.</summary>
    public unsafe struct IReadFile
    {
        private int handle;

        public string getFileName()
        {
            fixed (IReadFile* self = &this) return NativeObjects.Get<ReadFileState>(self).FileName;
        }

        public int getSize()
        {
            fixed (IReadFile* self = &this) return NativeObjects.Get<ReadFileState>(self).Data.Length;
        }

        internal byte[] Data
        {
            get { fixed (IReadFile* self = &this) return NativeObjects.Get<ReadFileState>(self).Data; }
        }

        public void drop()
        {
            // Frees the read file at once, unlike Irrlicht, where drop lowers a reference count
            // and the file is deleted only when that count reaches zero.
            fixed (IReadFile* self = &this) NativeObjects.Free(self);
        }
    }

    public unsafe struct IFileSystem
    {
        private int handle;

        /// <summary>Wraps a copy of the memory block as a read file named fileName.</summary>
        public IReadFile* createMemoryReadFile(void* memory, int len, string fileName, bool deleteMemoryWhenDropped)
        {
            // The bytes are copied and deleteMemoryWhenDropped is ignored, so the caller keeps
            // ownership of the block; Irrlicht's memory read file reads the given memory in place
            // and deletes it on drop only when that flag is set.
            ReadFileState state = new ReadFileState();
            state.FileName = fileName;
            state.Data = new byte[len];
            Marshal.Copy((IntPtr)memory, state.Data, 0, len);
            return NativeObjects.Create<IReadFile>(state);
        }
    }
}

namespace irr.scene
{
    internal class MeshState
    {
        internal string Name;
        internal int FrameCount = 1;
        internal int[] IndexCounts;
        internal core.aabbox3df Box;
        internal string[] Dependencies;
        internal IntPtr[] Buffers;
        internal IntPtr Mesh;
    }

    public unsafe struct IMeshBuffer
    {
        private int handle;
        internal int index;

        public uint getIndexCount()
        {
            fixed (IMeshBuffer* self = &this) return (uint)NativeObjects.Get<MeshState>(self).IndexCounts[index];
        }
    }

    /// <summary>One frame of a mesh.</summary>
    public unsafe struct IMesh
    {
        private int handle;

        public uint getMeshBufferCount()
        {
            fixed (IMesh* self = &this) return (uint)NativeObjects.Get<MeshState>(self).IndexCounts.Length;
        }

        public IMeshBuffer* getMeshBuffer(uint nr)
        {
            fixed (IMesh* self = &this)
            {
                MeshState state = NativeObjects.Get<MeshState>(self);
                return nr < state.Buffers.Length ? (IMeshBuffer*)state.Buffers[nr] : null;
            }
        }

        public core.aabbox3df getBoundingBox()
        {
            fixed (IMesh* self = &this) return NativeObjects.Get<MeshState>(self).Box;
        }
    }

    public unsafe struct IAnimatedMesh
    {
        private int handle;

        public uint getFrameCount()
        {
            fixed (IAnimatedMesh* self = &this) return (uint)NativeObjects.Get<MeshState>(self).FrameCount;
        }

        public IMesh* getMesh(int frame)
        {
            // The frame argument is ignored and the one frame is always returned; Irrlicht's
            // animated meshes give a different mesh for each frame.
            fixed (IAnimatedMesh* self = &this) return (IMesh*)NativeObjects.Get<MeshState>(self).Mesh;
        }

        public core.aabbox3df getBoundingBox()
        {
            fixed (IAnimatedMesh* self = &this) return NativeObjects.Get<MeshState>(self).Box;
        }

        /// <summary>Files the mesh reads besides itself: material libraries and their textures.</summary>
        public string[] getDependentFiles()
        {
            fixed (IAnimatedMesh* self = &this) return NativeObjects.Get<MeshState>(self).Dependencies;
        }

        public string getName()
        {
            fixed (IAnimatedMesh* self = &this) return NativeObjects.Get<MeshState>(self).Name;
        }
    }

    public unsafe struct ICameraSceneNode
    {
        private int handle;
        public core.vector3df Position;
        public core.vector3df Target;
    }

    public unsafe struct ILightSceneNode
    {
        private int handle;
        public core.vector3df Position;
        public float Radius;
    }

    public unsafe struct ISceneManager
    {
        private int handle;

        private DeviceState State
        {
            get { fixed (ISceneManager* self = &this) return NativeObjects.Get<DeviceState>(self); }
        }

        /// <summary>Loads (or takes from the cache) the mesh of a file; null when it is missing or not a readable mesh.</summary>
        public IAnimatedMesh* getMesh(string fileName)
        {
            DeviceState state = State;
            IntPtr cached;
            if (state.MeshCache.TryGetValue(fileName, out cached))
                return (IAnimatedMesh*)cached;
            // The name is checked directly on disk, not through the engine's file system and its
            // archives, and only Wavefront OBJ text loads; Irrlicht's scene manager also reads
            // other mesh formats through its loaders.
            if (!File.Exists(fileName))
                return null;
            return Load(state, fileName, File.ReadAllBytes(fileName));
        }

        /// <summary>Loads (or takes from the cache) the mesh of a read file.</summary>
        public IAnimatedMesh* getMesh(io.IReadFile* file)
        {
            DeviceState state = State;
            IntPtr cached;
            string name = file->getFileName();
            if (name != null && state.MeshCache.TryGetValue(name, out cached))
                return (IAnimatedMesh*)cached;
            return Load(state, name, file->Data);
        }

        /// <summary>Drops a mesh from the cache and frees it.</summary>
        public void removeMesh(IAnimatedMesh* mesh)
        {
            if (mesh == null)
                return;
            DeviceState state = State;
            MeshState ms = NativeObjects.Get<MeshState>(mesh);
            if (ms == null)
                return;
            if (ms.Name != null)
                state.MeshCache.Remove(ms.Name);
            // The buffers, the frame and the mesh are freed at once, even where other holders
            // still point at them; Irrlicht's removeMesh only drops the mesh cache's reference.
            foreach (IntPtr b in ms.Buffers)
                NativeObjects.Free((void*)b);
            NativeObjects.Free((void*)ms.Mesh);
            NativeObjects.Free(mesh);
        }

        public ICameraSceneNode* addCameraSceneNode(core.vector3df position, core.vector3df lookat)
        {
            // The camera is a loose block that the scene manager does not track and never draws;
            // in Irrlicht the new node joins the scene graph under the root node and takes part in
            // rendering.
            ICameraSceneNode* camera = NativeObjects.Create<ICameraSceneNode>(null);
            camera->Position = position;
            camera->Target = lookat;
            return camera;
        }

        public ILightSceneNode* addLightSceneNode(core.vector3df position, float radius)
        {
            // As with cameras, the light is not kept in any scene and lights nothing; drawAll here
            // draws no geometry at all.
            ILightSceneNode* light = NativeObjects.Create<ILightSceneNode>(null);
            light->Position = position;
            light->Radius = radius;
            return light;
        }

        /// <summary>Removes a camera or light node.</summary>
        public void removeNode(void* node)
        {
            NativeObjects.Free(node);
        }

        /// <summary>Draws the scene; the null device renders no geometry.</summary>
        public void drawAll()
        {
        }

        private static IAnimatedMesh* Load(DeviceState state, string name, byte[] data)
        {
            MeshState ms = ObjReader.Read(name, data);
            if (ms == null)
                return null;
            ms.Name = name;
            IAnimatedMesh* mesh = NativeObjects.Create<IAnimatedMesh>(ms);
            ms.Mesh = (IntPtr)NativeObjects.Create<IMesh>(ms);
            ms.Buffers = new IntPtr[ms.IndexCounts.Length];
            for (int i = 0; i < ms.Buffers.Length; i++)
            {
                IMeshBuffer* b = NativeObjects.Create<IMeshBuffer>(ms);
                b->index = i;
                ms.Buffers[i] = (IntPtr)b;
            }
            if (name != null)
                state.MeshCache[name] = (IntPtr)mesh;
            return mesh;
        }
    }

    /// <summary>Reads Wavefront OBJ text: one buffer per material group, triangles of the faces, the box of the vertices.</summary>
    internal static class ObjReader
    {
        internal static MeshState Read(string name, byte[] data)
        {
            if (name == null || !name.EndsWith(".obj", StringComparison.OrdinalIgnoreCase))
                return null;
            List<int> buffers = new List<int>();
            List<string> deps = new List<string>();
            int current = -1;
            bool any = false;
            float[] min = { float.MaxValue, float.MaxValue, float.MaxValue };
            float[] max = { float.MinValue, float.MinValue, float.MinValue };
            foreach (string raw in Encoding.ASCII.GetString(data).Split('\n'))
            {
                string line = raw.Trim();
                string[] parts = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length == 0)
                    continue;
                switch (parts[0])
                {
                    case "v":
                        if (parts.Length < 4)
                            return null;
                        for (int i = 0; i < 3; i++)
                        {
                            float f;
                            if (!float.TryParse(parts[i + 1], NumberStyles.Float, CultureInfo.InvariantCulture, out f))
                                return null;
                            min[i] = Math.Min(min[i], f);
                            max[i] = Math.Max(max[i], f);
                        }
                        any = true;
                        break;
                    case "usemtl":
                        buffers.Add(0);
                        current = buffers.Count - 1;
                        break;
                    case "f":
                        if (current < 0)
                        {
                            buffers.Add(0);
                            current = 0;
                        }
                        if (parts.Length >= 4)
                            buffers[current] += 3 * (parts.Length - 3);
                        break;
                    case "mtllib":
                        string lib = line.Substring(6).Trim();
                        deps.Add(lib);
                        string libPath = File.Exists(name) ? Path.Combine(Path.GetDirectoryName(Path.GetFullPath(name)), lib) : null;
                        if (libPath != null && File.Exists(libPath))
                            foreach (string mtl in File.ReadAllLines(libPath))
                            {
                                string m = mtl.Trim();
                                if (m.StartsWith("map_", StringComparison.Ordinal) && m.IndexOf(' ') > 0)
                                {
                                    string tex = m.Substring(m.IndexOf(' ') + 1).Trim();
                                    if (!deps.Contains(tex))
                                        deps.Add(tex);
                                }
                            }
                        break;
                }
            }
            if (!any)
                return null;
            buffers.RemoveAll(c => c == 0);
            MeshState ms = new MeshState();
            ms.IndexCounts = buffers.ToArray();
            ms.Box.MinEdge = new core.vector3df(min[0], min[1], min[2]);
            ms.Box.MaxEdge = new core.vector3df(max[0], max[1], max[2]);
            ms.Dependencies = deps.ToArray();
            return ms;
        }
    }
}
