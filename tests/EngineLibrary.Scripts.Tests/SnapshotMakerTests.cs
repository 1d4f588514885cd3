/*
 * Checks the snapshot maker's mesh measuring against a small box model. The constructor writes an
 * OBJ file and its material file into a new temp folder. Each test hands the maker either that
 * path or the same text as a stream, and compares the results with numbers worked from the box's
 * corners. Dispose frees the maker and deletes the folder and its files.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using ELDENIA.Arena3D.Design;
using Xunit;

namespace EngineLibrary.Scripts.Tests
{
    public class SnapshotMakerTests : IDisposable
    {
        /// <summary>
        /// Eight corners span 0 to 2 on x, 0 to 4 on y and 0 to 6 on z; three four-corner faces use
        /// materials a and b, and box.mtl is named as the material library.
        /// </summary>
        private const string Box = "mtllib box.mtl\nv 0 0 0\nv 2 0 0\nv 2 4 0\nv 0 4 0\nv 0 0 6\nv 2 0 6\nv 2 4 6\nv 0 4 6\nusemtl a\nf 1 2 3 4\nf 5 6 7 8\nusemtl b\nf 1 2 6 5\n";
        /// <summary>
        /// A GUID folder name per test instance keeps runs from sharing files.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "snapshot-" + Guid.NewGuid().ToString("N"));
        private readonly string path;
        private readonly C3DSnapshotMaker maker = new C3DSnapshotMaker();

        public SnapshotMakerTests()
        {
            Directory.CreateDirectory(dir);
            path = Path.Combine(dir, "box.obj");
            File.WriteAllText(path, Box);
            // Only material a is defined, with a diffuse texture, so wood.png is reported as a
            // dependency although the file is never written.
            File.WriteAllText(Path.Combine(dir, "box.mtl"), "newmtl a\nmap_Kd wood.png\n");
        }

        public void Dispose()
        {
            maker.Dispose();
            Directory.Delete(dir, true);
        }

        [Fact]
        public void MultiactionMeasuresAMeshFileAndMakesItsThumbnail()
        {
            MultiactionParams p = new MultiactionParams();
            // The flags are combined so one call returns all six kinds of result.
            p.mask = (int)(MultiactionParams.Masks.Thumbnail | MultiactionParams.Masks.Size | MultiactionParams.Masks.FrameCount
                | MultiactionParams.Masks.PolygonCount | MultiactionParams.Masks.DependentFiles | MultiactionParams.Masks.Scale);
            p.path = path;
            p.width = 64;
            p.height = 32;
            p.backColor = Color.FromArgb(255, 10, 20, 30);
            p.sizeForScale = new Vector(4, 0, 0);
            MultiactionResults r = maker.Multiaction(p);

            // 6 is two per four-corner face, for the box's three faces.
            Assert.Equal(6, r.PolygonCount);
            Assert.Equal(1, r.FramesCount);
            Assert.Equal(new[] { 2.0, 4, 6 }, new[] { r.Size.X, r.Size.Y, r.Size.Z });
            // 2 is the requested x size of 4 over the box's x extent of 2.
            Assert.Equal(2, r.scale);
            Assert.Equal(new[] { "box.mtl", "wood.png" }, r.Dependencies);
            Assert.Equal(new Size(64, 32), r.Thumbnail.Size);
            // The pixel at (1,1) is expected to show the requested background colour.
            Assert.Equal(p.backColor.ToArgb(), r.Thumbnail.GetPixel(1, 1).ToArgb());
        }

        [Fact]
        public void MeshFromAStreamIsMeasuredTurned()
        {
            CStreamObject stream = new CStreamObject();
            stream.FileName = "box.obj";
            stream.StreamData = new MemoryStream(Encoding.ASCII.GetBytes(Box));
            Assert.Equal(6, maker.GetMeshPolygonCount(stream));
            // A 90 degree turn about z swaps the x and y extents, so 2 by 4 becomes 4 by 2,
            // compared to six decimal places.
            Vector size = maker.GetMeshSize(stream, 1, new Vector(0, 0, 90), 0);
            Assert.Equal(4, size.X, 6);
            Assert.Equal(2, size.Y, 6);
        }

        [Fact]
        public void ResultCodesTellNoDeviceFromAMissingMesh()
        {
            string missing = Path.Combine(dir, "missing.obj");
            // For a file that can't be read, counts come back as -1 and sizes and snapshots as
            // null.
            Assert.Equal(-1, maker.GetMeshPolygonCount(missing));
            Assert.Equal(-1, maker.GetMeshFramesCount(missing));
            Assert.Null(maker.GetMeshSize(missing, 1, new Vector(), 0));
            Assert.Null(maker.MakeMeshSnapshot(missing, new Vector(), new Vector()));

            // a request naming both a path and a stream gets an empty result
            MultiactionParams both = new MultiactionParams();
            both.mask = (int)MultiactionParams.Masks.PolygonCount;
            both.path = path;
            both.stream = new CStreamObject();
            // The polygon count stays 0 when the request names both sources.
            Assert.Equal(0, maker.Multiaction(both).PolygonCount);

            maker.Dispose();
            Assert.False(maker.Initialized);
            // After Dispose the maker answers 0 even for the existing box, which is how the
            // results tell an uninitialised maker from a missing mesh.
            Assert.Equal(0, maker.GetMeshPolygonCount(path));
            Assert.Equal(0, maker.GetMeshFramesCount(path));
        }
    }
}
