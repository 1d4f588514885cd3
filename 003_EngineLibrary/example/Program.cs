/*
 * Runs engine-library work from the command line. With "--snapshot mesh png" first, one
 * Multiaction pass of C3DSnapshotMaker prints the mesh's metrics and saves its thumbnail.
 * Otherwise the [RCScript] TestCommandScript classes are found by reflection, each named script
 * runs in argument order on one shared engine control, the control's scene is printed, and --show
 * then hosts that control in a form.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Common.Scripting;
using EngineLibrary;

namespace EngineLibrary.Example
{
    /// <summary>
    /// EngineLibrary.Example.exe [script ...] [--show] : runs the named [RCScript] scripts (all found are listed) on an engine control, prints the scene.
    /// EngineLibrary.Example.exe --snapshot mesh.obj out.png : thumbnail and metrics of a mesh through C3DSnapshotMaker.
    /// </summary>
    static class Program
    {
        [STAThread]
        static int Main(string[] args)
        {
            // Arguments past the third are ignored; with fewer than three, "--snapshot" falls
            // through and fails below as an unknown script name.
            if (args.Length >= 3 && args[0] == "--snapshot")
                return Snapshot(args[1], args[2]);

            // the script host: every [RCScript] class of the scripts assembly
            Dictionary<string, Type> scripts = typeof(TestCommandScript).Assembly.GetTypes()
                .Where(t => t.GetCustomAttributes(typeof(RCScriptAttribute), false).Length > 0 && typeof(TestCommandScript).IsAssignableFrom(t))
                .ToDictionary(t => t.Name, StringComparer.OrdinalIgnoreCase);
            // Keys are simple class names matched ignoring case, so "myscript" selects MyScript;
            // they are printed sorted before any script runs.
            Console.WriteLine("[RCScript] classes: " + string.Join(", ", scripts.Keys.OrderBy(n => n)));

            EngineLibraryControl control = new EngineLibraryControl();
            control.Size = new Size(640, 480);
            control.InitializeEngine(Color.SteelBlue);
            bool show = false;
            foreach (string name in args)
            {
                // --show may stand anywhere among the names; the form opens only after every
                // script has run.
                if (name == "--show") { show = true; continue; }
                Type type;
                if (!scripts.TryGetValue(name, out type))
                {
                    // An unknown name stops the run with exit code 1: scripts named before it have
                    // already run, but the scene is not printed.
                    Console.Error.WriteLine("no script " + name);
                    return 1;
                }
                // A fresh instance per occurrence, so a name given twice runs twice on the same
                // control.
                TestCommandScript script = (TestCommandScript)Activator.CreateInstance(type);
                // A false result is only printed; it neither stops the loop nor changes the exit
                // code.
                Console.WriteLine("ran {0}: {1}", type.Name, script.ExecuteCommandBatch(control));
            }
            Print(control.Scene);
            if (show)
            {
                Form form = new Form();
                form.Text = "Engine control";
                // The client area takes the control's 640x480 before Fill docking makes the
                // control follow later resizing of the form.
                form.ClientSize = control.Size;
                control.Dock = DockStyle.Fill;
                form.Controls.Add(control);
                Application.Run(form);
            }
            return 0;
        }

        static void Print(EngineScene scene)
        {
            Console.WriteLine("split mode: {0} ({1} %, vertical {2}), views: {3}, event response: {4}, key mode switching: {5}",
                scene.SplitMode, scene.SplitPercentage, scene.SplitVertical, scene.ViewCount, scene.EventResponseMode, scene.AllowKeyModeSwitching);
            foreach (CFractionRectangle r in scene.ViewRects)
                Console.WriteLine("  view ({0}, {1}) - ({2}, {3})", r.left, r.top, r.right, r.bottom);
            foreach (CameraState c in scene.Cameras.Values)
                Console.WriteLine("camera {0}: {1} at {2} -> {3}, near {4}, far {5}, width {6}, FOV {7}", c.Index, c.Type, c.Position, c.Target, c.Near, c.Far, c.Width, c.FOV);
            foreach (SceneNodeState n in scene.Lights)
                Console.WriteLine("light node {0}: {1} at {2}, rotation {3}, radius {4}, colour {5}, shadow {6}", n.ID, n.Light.Type, n.Position, n.Rotation, n.Light.Radius, n.Light.Color, n.Light.CastShadow);
            // Only nodes without a light; hidden parts counts the ItemVisibility entries set to
            // false, and a missing animation prints "-".
            foreach (SceneNodeState n in scene.Nodes.Values.Where(n => n.Light == null))
                Console.WriteLine("node {0}: {1} meshes, {2} lines, hidden parts {3}, animation {4}", n.ID, n.Structure.Meshes.Count, n.Structure.Lines.Count,
                    n.ItemVisibility.Count(p => !p.Value), n.Animation == null ? "-" : n.Animation.StartFrame + ".." + n.Animation.EndFrame);
        }

        static int Snapshot(string mesh, string png)
        {
            using (C3DSnapshotMaker maker = new C3DSnapshotMaker())
            {
                MultiactionParams p = new MultiactionParams();
                // Asks for thumbnail, size, frames, polygons, unit and dependencies; Scale is not
                // set, so the result's scale keeps its default.
                p.mask = (int)(MultiactionParams.Masks.Thumbnail | MultiactionParams.Masks.Size | MultiactionParams.Masks.FrameCount
                    | MultiactionParams.Masks.PolygonCount | MultiactionParams.Masks.MeshUnit | MultiactionParams.Masks.DependentFiles);
                p.path = mesh;
                p.cameraPosition = EnumSMCameraPosition.fbl;
                p.bShowReferenceCross = true;
                MultiactionResults r = maker.Multiaction(p);
                Console.WriteLine("initialized: {0}, polygons: {1}, frames: {2}, size: {3}, units: {4}, dependencies: {5}",
                    maker.Initialized, r.PolygonCount, r.FramesCount, r.Size, r.Units, r.Dependencies == null ? "-" : string.Join(";", r.Dependencies));
                // The metrics are printed even when no thumbnail was made; only then is the exit
                // code 1.
                if (r.Thumbnail == null)
                    return 1;
                r.Thumbnail.Save(png);
                Console.WriteLine("thumbnail {0}x{1} -> {2}", r.Thumbnail.Width, r.Thumbnail.Height, png);
            }
            return 0;
        }
    }
}
