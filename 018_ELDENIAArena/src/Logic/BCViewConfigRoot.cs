/*
 * Presents a view configuration as a root node of the editor explorer tree and supplies its
 * children and toolbox groups. The constructor unwraps the wrapped data object and keeps its
 * related ViewConfig, whose owning scene later supplies the camera list. GetChildren reads the
 * layout panel of the active editor window, but only when that window is a SceneLayoutEditor.
 * GetToolboxGroups builds a container group and a name-sorted camera group. Both methods return
 * null, not an empty array, when their precondition fails.
 */
namespace ELDENIA.Arena.Logic
{
    using ELDENIA.Arena.UI.Visualization;
    using ELDENIA.ADK.UI;
    using ELDENIA.ADK.UI.BusinessClasses;
    using ELDENIA.ADK.UI.ToolWindows;
    using ELDENIA.ADK.UI.Registration;
    using ELDENIA.ADK.UI.Services;
    using ELDENIA.Arena3D.Design;
    using System;
    using System.Collections.Generic;
    using ELDENIA.DataStore.Engine;

    [BusinessClass("ELDENIA.Arena.Logic.VDCViewConfigRoot")]
    public class BCViewConfigRoot : BCExplorerRootBase
    {
        private ViewConfig _data;

        public BCViewConfigRoot(VDCViewConfigRoot obj) : this(new DataMemberInfo( obj))
        {
        }

        public BCViewConfigRoot(DataMemberInfo data) : base(data.Data)
        {
            // The cast throws InvalidCastException unless data.Data is a VDCViewConfigRoot; the
            // kept ViewConfig is needed later for its Owner scene.
            this._data = ((VDCViewConfigRoot) data.Data).RelatedDataObject;
        }

        public VDCViewConfigRoot Data
        {
            get
            {
                return (VDCViewConfigRoot)base.Data;
            }
        }

        public override string ExplorerID
        {
            get
            {
                return "EditorExplorerToolWindow";
            }
        }

        public override IconDisplayFormat IconFormat
        {
            get
            {
                return IconDisplayFormat.Small;
            }
        }

        public override string IconKey
        {
            get
            {
                return "configuration";
            }
        }

        public override BCExplorerBase[] GetChildren()
        {
            // The as-cast gives null when no editor is active or it is another kind of window, and
            // then the method returns null.
            ELDENIA.Arena.UI.Visualization.SceneLayoutEditor layoutEditorForScene = EditorWindowsServiceProvider.Instance.ActiveEditorWindow as ELDENIA.Arena.UI.Visualization.SceneLayoutEditor;
            if (layoutEditorForScene != null)
            {
                ELDENIA.Arena.UI.Visualization.LayoutPanel panel = layoutEditorForScene.Panel;
                List<BCExplorerBase> list = new List<BCExplorerBase>();
                // Any DisplayList value besides Root and Content adds nothing, so the result is an
                // empty array.
                switch (this.Data.List)
                {
                    case DisplayList.Root:
                        // Root lists every control of the panel as a flat set of children.
                        foreach (ELDENIA.Arena.UI.Visualization.LayoutControl control2 in panel.AllControls)
                        {
                            list.Add(control2.GetBusinessClass());
                        }
                        break;

                    case DisplayList.Content:
                        // Content yields at most one child: a container panel is wrapped in a new
                        // BCLayoutPanel, a single-control panel gives its control, and an empty
                        // panel gives none.
                        if (panel.IsContainerPanel)
                        {
                            list.Add(new BCLayoutPanel(new VDCLayoutPanel(panel)));
                        }
                        else if (!panel.IsEmptyPanel)
                        {
                            list.Add(panel.Control.GetBusinessClass());
                        }
                        break;
                }
                return list.ToArray();
            }
            return null;
        }

        public override ToolboxGroup[] GetToolboxGroups()
        {
            if (ELDENIA.Edgtr.Inst.Niedu)
            {
                ToolboxGroup item = new ToolboxGroup("Containers");
                item.Items.Add(new ToolboxItem("Split Horizontally", GraphicsServiceProvider.Instance.GetPictureIndex("hwins"), new ToolboxType("SplitHorizontally", 150, 20)));
                item.Items.Add(new ToolboxItem("Split Vertically", GraphicsServiceProvider.Instance.GetPictureIndex("vwins"), new ToolboxType("SplitVertically", 150, 20)));
                item.Expanded = true;
                ToolboxGroup group2 = new ToolboxGroup("Views");
                int pictureIndex = GraphicsServiceProvider.Instance.GetPictureIndex("orthocamera");
                int index = GraphicsServiceProvider.Instance.GetPictureIndex("mayacamera");
                // Throws InvalidCastException if the view configuration's owner is not a Scene.
                ELDENIA.Arena3D.Design.Scene owner = (ELDENIA.Arena3D.Design.Scene) this._data.Owner;
                // Keyed by camera name so items come out sorted, e.g. cameras Top and Front appear
                // as Front, Top; a duplicate name makes Add throw ArgumentException.
                SortedDictionary<string, ToolboxItem> dictionary = new SortedDictionary<string, ToolboxItem>();
                foreach (Camera camera in owner.Cameras)
                {
                    // Ortho cameras get the orthocamera icon and all other types the mayacamera
                    // icon; the camera ID travels in the ToolboxType.
                    dictionary.Add(camera.Name, new ToolboxItem(camera.Name, (camera.Type == CameraType.Ortho) ? pictureIndex : index, new ToolboxType("SceneCameraControl", 150, 20, camera.ID)));
                }
                // With no cameras, the Views group is still returned, just empty and not expanded.
                if (dictionary.Count > 0)
                {
                    foreach (string str in dictionary.Keys)
                    {
                        group2.Items.Add(dictionary[str]);
                    }
                    group2.Expanded = true;
                }
                // Views is listed before Containers.
                return new ToolboxGroup[] { group2, item };
            }
            return null;
        }
    }
}
