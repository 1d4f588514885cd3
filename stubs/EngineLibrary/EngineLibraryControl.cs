// Stand-in for the 3D engine control (a WinForms control over a native 3D engine). The renderer is
// not rebuilt: the control keeps the scene that the command batches build (EngineScene), answers
// queries and results from it, raises its Fire* events from its own input, and paints a plain view
// (background, view layout and a summary of the scene).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    public class EngineLibraryControl : UserControl
    {
        public delegate void DFireNodeRotationChanged(object sender, VectorPropertyEventArgs args);
        public delegate void DFireNodePositionChanged(object sender, List<MNodeItemInfo> NodeItems);
        public delegate void DFireNodeScaleChanged(object sender, ScalarPropertyEventArgs args);
        public delegate void DFireNodeSelectionChanged(object sender, SelectionChangeEventArgs args);
        public delegate void DFireGOChanged(object sender, List<MNodeItemInfo> NodeItems, Action action);
        public delegate void DFireTrackPointClicked(object sender, TrackPointClickedEventArgs args);
        public delegate void DFireTrackDoubleClick(object sender, TrackPointClickedEventArgs args);
        public delegate void DFireNodeLockChanged(object sender, SelectionChangeEventArgs args);
        public delegate void DImmediateInfo(object sender, ImmediateInfoEventArgs args);
        public delegate void DNodeItemsChanged(object sender, NodeItemsEventArgs args);
        public delegate void DModeChanged(object sender, IrrlichtModeEventArgs args);
        public delegate void DWalkthroughChanged(object sender, WalkthroughEventArgs args);
        public delegate void DFireKeyPress(object sender, KeyPressEventArgs args);
        public delegate void DNodeDoubleClicked(object sender, NodeDoubleClickedArgs args);

        public event DFireNodeRotationChanged FireNodeRotationChanged;
        public event DFireNodePositionChanged FireNodePositionChanged;
        public event DFireNodeScaleChanged FireNodeScaleChanged;
        public event DFireNodeSelectionChanged FireNodeSelectionChanged;
        public event DFireGOChanged FireGOChanged;
        public event DFireTrackPointClicked FireTrackPointClicked;
        public event DFireTrackDoubleClick FireTrackDoubleClick;
        public event DFireNodeLockChanged FireNodeLockChanged;
        public event DImmediateInfo FireImmediateInfo;
        public event DNodeItemsChanged FireNodeItemsChanged;
        public event DModeChanged FireModeChanged;
        public event DWalkthroughChanged FireWalkthroughChanged;
        public event DFireKeyPress FireKeyPress;
        public event DNodeDoubleClicked FireNodeDoubleClicked;

        private readonly EngineScene m_scene = new EngineScene();
        private bool m_initialized;
        private string m_slowInfo;

        public EngineLibraryControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            // The scene window takes toolbox items and explorer objects dropped on the engine's view.
            AllowDrop = true;
        }

        /// <summary>The scene the command batches built.</summary>
        public EngineScene Scene
        {
            get { return m_scene; }
        }

        /// <summary>The batch RunCommandBatch ran last.</summary>
        public CCommandBatch LastBatch { get; private set; }

        /// <summary>Number of batches RunCommandBatch ran.</summary>
        public int BatchCount { get; private set; }

        /// <summary>True once InitializeEngine ran.</summary>
        public bool Initialized
        {
            get { return m_initialized; }
        }

        /// <summary>Starts the engine with a background colour; the stand-in always can.</summary>
        public bool InitializeEngine(Color backColor)
        {
            m_scene.BackgroundColor = backColor;
            m_initialized = true;
            Invalidate();
            return true;
        }

        /// <summary>Runs the batch's commands in order on the scene; one result per command.</summary>
        public List<CCommandResult> RunCommandBatch(CCommandBatch batch)
        {
            LastBatch = batch;
            BatchCount++;
            bool walking = Walking;
            List<CCommandResult> results = new List<CCommandResult>();
            foreach (CCommand command in batch.Commands)
            {
                CCommandResult result = command.Execute(m_scene);
                results.Add(result);
                CCommandSetNodePosition move = command as CCommandSetNodePosition;
                if (move != null && move.EnabledBackNotification && result.Success && FireNodePositionChanged != null)
                {
                    MNodeItemInfo info = new MNodeItemInfo();
                    info.NodeIndex = move.nodeID;
                    info.ItemType = EDT_GO_TYPE.NODE;
                    info.ItemVector = m_scene.GetNode(move.nodeID).Position.Clone();
                    FireNodePositionChanged(this, new List<MNodeItemInfo> { info });
                }
            }
            if (walking != Walking)
                NotifyWalkthrough();
            Invalidate();
            return results;
        }

        /// <summary>True while view 0 has a first-person (walkthrough) camera.</summary>
        private bool Walking
        {
            get
            {
                CameraState camera;
                return m_scene.Cameras.TryGetValue(0, out camera) && camera.Type == CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            }
        }

        /// <summary>Tells of the walkthrough turned on or off once the current call is over, as the engine does from its loop.</summary>
        private void NotifyWalkthrough()
        {
            bool on = Walking;
            MethodInvoker fire = delegate
            {
                if (FireWalkthroughChanged != null)
                    FireWalkthroughChanged(this, new WalkthroughEventArgs(on));
            };
            if (IsHandleCreated)
                BeginInvoke(fire);
            else
                fire();
        }

        public void SetMode(IrrlichtMode mode)
        {
            m_scene.Mode = mode;
            Invalidate();
        }

        public void SetGridParameters(bool visible, double majorSpacing, double size, Color majorColor, Color color)
        {
            m_scene.GridVisible = visible;
            m_scene.GridMajorSpacing = majorSpacing;
            m_scene.GridSize = size;
            m_scene.GridMajorColor = majorColor;
            m_scene.GridColor = color;
            Invalidate();
        }

        public void HideGrid()
        {
            m_scene.GridVisible = false;
            Invalidate();
        }

        public void SetMaxFrameRate(int frameRate)
        {
            m_scene.MaxFrameRate = frameRate;
        }

        public void SetInfoVisible(bool visible)
        {
            m_scene.InfoVisible = visible;
            Invalidate();
        }

        public void SetBackgroundColor(Color color)
        {
            m_scene.BackgroundColor = color;
            m_scene.HasSkyTexture = false;
            Invalidate();
        }

        public void SetSkyTexture(CStreamObject texture, double texturePercentage, double halfSpherePercentage)
        {
            m_scene.HasSkyTexture = texture != null;
            m_scene.SkyTexturePercentage = texturePercentage;
            m_scene.SkyHalfSpherePercentage = halfSpherePercentage;
            Invalidate();
        }

        public void SetSpeed(double speed)
        {
            m_scene.Speed = speed;
        }

        public void SynchronizeCameras(bool synchronize)
        {
            m_scene.CamerasSynchronized = synchronize;
        }

        /// <summary>Aims the perspective camera (view 0) at the middle of the box around the given edge points.</summary>
        public void FindInScenePerspective(Vector[] edges)
        {
            if (edges == null || edges.Length == 0)
                return;
            Vector min = edges[0].Clone(), max = edges[0].Clone();
            foreach (Vector v in edges)
            {
                min.Set(Math.Min(min.X, v.X), Math.Min(min.Y, v.Y), Math.Min(min.Z, v.Z));
                max.Set(Math.Max(max.X, v.X), Math.Max(max.Y, v.Y), Math.Max(max.Z, v.Z));
            }
            LookAt(new Vector((min.X + max.X) / 2, (min.Y + max.Y) / 2, (min.Z + max.Z) / 2));
        }

        /// <summary>Aims the perspective camera (view 0) at a node.</summary>
        public void FindInScenePerspective(int nodeID, double zoom)
        {
            SceneNodeState node = m_scene.GetNode(nodeID);
            if (node != null)
                LookAt(node.Position);
        }

        private void LookAt(Vector target)
        {
            CameraState camera;
            if (!m_scene.Cameras.TryGetValue(0, out camera))
            {
                camera = new CameraState();
                m_scene.Cameras[0] = camera;
            }
            camera.Position = new Vector(camera.Position.X - camera.Target.X + target.X, camera.Position.Y - camera.Target.Y + target.Y, camera.Position.Z - camera.Target.Z + target.Z);
            camera.Target = target.Clone();
            Invalidate();
        }

        /// <summary>The area of the active view, in client coordinates.</summary>
        public Rectangle ActiveRectangle
        {
            get
            {
                if (m_scene.ViewRects.Count > 0)
                    return ToClient(m_scene.ViewRects[0]);
                return ClientRectangle;
            }
        }

        /// <summary>Floor point (Z 0) under a desktop point.</summary>
        public Vector ConvertDesktopCoordinates(int x, int y)
        {
            Point p = PointToClient(new Point(x, y));
            return ConvertClientCoordinates(p.X, p.Y);
        }

        /// <summary>
        /// Floor point (Z 0) under a client point: the ray of camera 0 through the point of the active view, Z up.
        /// FOV spans the view's width, as the 3D package draws a camera's frustum; an ortho camera's rays run
        /// parallel, Width units across the view.
        /// </summary>
        internal Vector ConvertClientCoordinates(int x, int y)
        {
            Rectangle view = ActiveRectangle;
            CameraState camera = m_scene.Cameras[0];
            Vector forward = camera.Target - camera.Position;
            forward.Normalize();
            // Right is forward x up; a camera looking straight down has +X to the right.
            Vector right = forward.X == 0 && forward.Y == 0 ? new Vector(1, 0, 0) : new Vector(forward.Y, -forward.X, 0);
            right.Normalize();
            Vector up = new Vector(right.Y * forward.Z - right.Z * forward.Y, right.Z * forward.X - right.X * forward.Z, right.X * forward.Y - right.Y * forward.X);
            Vector across = right * (x - (view.Left + view.Width / 2.0)) + up * (view.Top + view.Height / 2.0 - y);
            Vector origin = camera.Position, direction = forward;
            if (camera.Ortho)
                origin = origin + across * (camera.Width / view.Width);
            else
                direction = direction + across * (Math.Tan(camera.FOV / 2) / (view.Width / 2.0));
            double t = -origin.Z / direction.Z;
            return new Vector(origin.X + direction.X * t, origin.Y + direction.Y * t, 0);
        }

        /// <summary>Shows that rendering cannot keep up with the simulation.</summary>
        public void ShowSlowInfo(object source)
        {
            m_slowInfo = "Rendering performance diminished";
            Invalidate();
        }

        public void CancelGraphicDiminishedInfo()
        {
            m_slowInfo = null;
            Invalidate();
        }

        /// <summary>
        /// In path mode a left click first picks the nearest visible top-level node whose place lies within one unit
        /// of the floor point under the click, and tells of it as selected; then it is a point of the route being
        /// drawn. A station is a unit cube at the scene's mesh scale (0.1 in a new scene): one unit is a margin
        /// around it that a hand can hit.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left || m_scene.Mode != IrrlichtMode.Edgt)
                return;
            Vector p = ConvertClientCoordinates(e.X, e.Y);
            SceneNodeState picked = null;
            double nearest = 1;
            foreach (SceneNodeState node in m_scene.Nodes.Values)
            {
                double d = new Vector(node.Position.X - p.X, node.Position.Y - p.Y, 0).Length;
                if (node.ParentID == -1 && node.Visible && d <= nearest)
                {
                    picked = node;
                    nearest = d;
                }
            }
            if (picked != null && FireNodeSelectionChanged != null)
                FireNodeSelectionChanged(this, new SelectionChangeEventArgs(picked.ID, true));
            if (FireTrackPointClicked != null)
                FireTrackPointClicked(this, new TrackPointClickedEventArgs(-1, e.X, e.Y));
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return true;
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            // Escape ends the walkthrough: the camera of view 0 is free again where it stands.
            if (e.KeyCode == Keys.Escape && Walking)
            {
                m_scene.Cameras[0].Type = CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA;
                NotifyWalkthrough();
            }
            if (FireKeyPress != null)
                FireKeyPress(this, new KeyPressEventArgs(e.KeyCode));
        }

        private Rectangle ToClient(CFractionRectangle r)
        {
            Rectangle c = ClientRectangle;
            return Rectangle.FromLTRB(c.Left + (int)(r.left * c.Width), c.Top + (int)(r.top * c.Height), c.Left + (int)(r.right * c.Width), c.Top + (int)(r.bottom * c.Height));
        }

        /// <summary>Plain view: background, the view layout, and a few lines on the scene.</summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(m_scene.BackgroundColor.IsEmpty ? SystemColors.ControlDark : m_scene.BackgroundColor);
            List<Rectangle> views = new List<Rectangle>();
            if (m_scene.ViewRects.Count > 0)
            {
                foreach (CFractionRectangle r in m_scene.ViewRects)
                    views.Add(ToClient(r));
            }
            else if (m_scene.SplitMode)
            {
                Rectangle c = ClientRectangle;
                if (m_scene.SplitVertical)
                {
                    int w = (int)(c.Width * m_scene.SplitPercentage / 100.0);
                    views.Add(new Rectangle(c.Left, c.Top, w, c.Height));
                    views.Add(Rectangle.FromLTRB(c.Left + w, c.Top, c.Right, c.Bottom));
                }
                else
                {
                    int h = (int)(c.Height * m_scene.SplitPercentage / 100.0);
                    views.Add(new Rectangle(c.Left, c.Top, c.Width, h));
                    views.Add(Rectangle.FromLTRB(c.Left, c.Top + h, c.Right, c.Bottom));
                }
            }
            else
                views.Add(ClientRectangle);
            using (Pen pen = new Pen(Color.White, Math.Max(1, m_scene.SplitterThickness)))
            using (Brush brush = new SolidBrush(Color.White))
            {
                for (int i = 0; i < views.Count; i++)
                {
                    Rectangle v = views[i];
                    if (views.Count > 1)
                        g.DrawRectangle(pen, v.X, v.Y, Math.Max(0, v.Width - 1), Math.Max(0, v.Height - 1));
                    CameraState camera;
                    string text = "view " + i + (m_scene.Cameras.TryGetValue(i, out camera) ? ": " + camera.Type : "");
                    g.DrawString(text, Font, brush, v.X + 4, v.Y + 4);
                }
                string summary = string.Format("{0} nodes, {1} lights, {2} cameras, mode {3}{4}", m_scene.Nodes.Count, m_scene.Lights.Count, m_scene.Cameras.Count, m_scene.Mode, m_slowInfo == null ? "" : " - " + m_slowInfo);
                g.DrawString(summary, Font, brush, 4, Math.Max(0, ClientSize.Height - Font.Height - 4));
            }
        }
    }

    /// <summary>Helpers on the engine control.</summary>
    public static class EngineLibraryControlExtension
    {
        /// <summary>Ground-plane point under a client point of the control.</summary>
        public static Vector ConvertControlCoordinates(EngineLibraryControl control, int x, int y)
        {
            return control.ConvertClientCoordinates(x, y);
        }

        /// <summary>Clears the selection of every node.</summary>
        public static void UnSelectAll(EngineLibraryControl control)
        {
            foreach (SceneNodeState node in control.Scene.Nodes.Values)
                node.Selected = false;
            control.Invalidate();
        }
    }
}
