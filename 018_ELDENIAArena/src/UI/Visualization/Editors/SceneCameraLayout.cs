using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Layouts;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI;
using ELDENIA.Arena.UI.Services;
using ELDENIA.Arena.UI.Services.Visualization;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.Visualization.Editors
{
    /// <summary>
    /// The casts to SceneWindow below depend on the constructor accepting only a SceneWindow.
    /// </summary>
    public class SceneCameraLayout : ControlLayout
    {
        
        private const string ORTHO_CAMERA = "ORTHO";
        
        private const string PERSPECTIVE_CAMERA = "PERS";
        
        private const string ITEM_FAR = "far";
        
        private const string ITEM_FOV = "fov";
        
        private const string ITEM_NEAR = "near";
        
        private const string ITEM_TARGET = "target";
        
        private const string ITEM_POSITION = "position";
        
        private const string ITEM_WIDTH = "width";
        
        private const string CAMERA_MODE = "CameraMode";
        
        /// <summary>
        /// Null when the window's data is not a Scene; both methods then skip the camera sections
        /// but still handle the camera mode.
        /// </summary>
        private Scene m_sceneDataObject;

        public SceneCameraLayout(SceneWindow ctrl) : 
                base(ctrl)
        {
            m_sceneDataObject = ctrl.DataObject.Data as Scene;
        }

        /// <summary>
        /// Writes five items per active camera: width only for ortho and FOV only for perspective,
        /// followed by one display-type item.
        /// </summary>
        public override void StoreLayout(ELDENIA.ADK.UI.Layouts.Layout layout)
        {
            ((SceneWindow)(m_control)).SceneViewManager.AutoSaveActiveCamera();
            string keyPrefix;
            LayoutItem item;
            // A missing camera writes no keys at all, and RestoreLayout then leaves the matching
            // defaults untouched.
            if ((m_sceneDataObject != null) 
                        && (m_sceneDataObject.ActiveOrthoCamera != null))
            {
                // Keeps the trailing underscore so that item names append directly, e.g.
                // "Scene1_ORTHO_width".
                keyPrefix = (m_control.Name + ("_" + (ORTHO_CAMERA + "_")));
                item = new LayoutItem((keyPrefix + ITEM_POSITION), m_sceneDataObject.ActiveOrthoCamera.Position.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_TARGET), m_sceneDataObject.ActiveOrthoCamera.Target.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_WIDTH), m_sceneDataObject.ActiveOrthoCamera.Width.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_NEAR), m_sceneDataObject.ActiveOrthoCamera.Near.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_FAR), m_sceneDataObject.ActiveOrthoCamera.Far.ToString());
                layout.AddLayoutItem(item);
            }
            if ((m_sceneDataObject != null) 
                        && (m_sceneDataObject.ActivePerspectiveCamera != null))
            {
                keyPrefix = (m_control.Name + ("_" + (PERSPECTIVE_CAMERA + "_")));
                item = new LayoutItem((keyPrefix + ITEM_POSITION), m_sceneDataObject.ActivePerspectiveCamera.Position.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_TARGET), m_sceneDataObject.ActivePerspectiveCamera.Target.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_NEAR), m_sceneDataObject.ActivePerspectiveCamera.Near.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_FAR), m_sceneDataObject.ActivePerspectiveCamera.Far.ToString());
                layout.AddLayoutItem(item);
                item = new LayoutItem((keyPrefix + ITEM_FOV), m_sceneDataObject.ActivePerspectiveCamera.FOV.ToString());
                layout.AddLayoutItem(item);
            }
            // Unlike the camera prefixes, this key has no trailing underscore and is used exactly
            // as built.
            keyPrefix = (m_control.Name + ("_" + CAMERA_MODE));
            item = new LayoutItem(keyPrefix, ((SceneWindow)(m_control)).DisplayType.ToString());
            layout.AddLayoutItem(item);
        }
        
        /// <summary>
        /// Layout items only seed cameras that the scene lacks; an existing active camera keeps its
        /// current values.
        /// </summary>
        public override void RestoreLayout(ELDENIA.ADK.UI.Layouts.Layout layout)
        {
            try
            {
                string keyPrefix;
                LayoutItem item;
                // The camera is created first and its name set before any items are read, so a
                // layout without these keys still yields a named camera with default values.
                if ((m_sceneDataObject != null) 
                            && (m_sceneDataObject.ActiveOrthoCamera == null))
                {
                    keyPrefix = (m_control.Name + ("_" + ORTHO_CAMERA));
                    m_sceneDataObject.AddActiveOrthoCamera();
                    m_sceneDataObject.ActiveOrthoCamera.Type = CameraType.Ortho;
                    // The camera's name is the prefix without its trailing underscore, e.g.
                    // "Scene1_ORTHO".
                    m_sceneDataObject.ActiveOrthoCamera.Name = keyPrefix;
                    keyPrefix = (keyPrefix + "_");
                    // Each item is optional: a missing key leaves that property at whatever
                    // AddActiveOrthoCamera set.
                    item = layout[(keyPrefix + ITEM_POSITION)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActiveOrthoCamera.Position.FromString(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_TARGET)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActiveOrthoCamera.Target.FromString(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_NEAR)];
                    if ((item != null))
                    {
                        // A value that cannot be parsed throws into the catch below, and every
                        // step after it is skipped.
                        m_sceneDataObject.ActiveOrthoCamera.Near = System.Convert.ToDouble(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_FAR)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActiveOrthoCamera.Far = System.Convert.ToDouble(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_WIDTH)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActiveOrthoCamera.Width = System.Convert.ToDouble(item.Value);
                    }
                }
                // Checked separately from the ortho block, so one camera can be restored while the
                // other already exists.
                if ((m_sceneDataObject != null) 
                            && (m_sceneDataObject.ActivePerspectiveCamera == null))
                {
                    keyPrefix = (m_control.Name + ("_" + PERSPECTIVE_CAMERA));
                    m_sceneDataObject.AddActivePerspectiveCamera();
                    m_sceneDataObject.ActivePerspectiveCamera.Type = CameraType.Perspective;
                    m_sceneDataObject.ActivePerspectiveCamera.Name = keyPrefix;
                    keyPrefix = (keyPrefix + "_");
                    item = layout[(keyPrefix + ITEM_POSITION)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActivePerspectiveCamera.Position.FromString(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_TARGET)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActivePerspectiveCamera.Target.FromString(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_NEAR)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActivePerspectiveCamera.Near = System.Convert.ToDouble(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_FAR)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActivePerspectiveCamera.Far = System.Convert.ToDouble(item.Value);
                    }
                    item = layout[(keyPrefix + ITEM_FOV)];
                    if ((item != null))
                    {
                        m_sceneDataObject.ActivePerspectiveCamera.FOV = System.Convert.ToDouble(item.Value);
                    }
                }
                // Must match the key that StoreLayout built, which has no ORTHO/PERS part.
                keyPrefix = (m_control.Name + ("_" + CAMERA_MODE));
                item = layout[keyPrefix];
                if ((item != null))
                {
                    SceneWindowDisplayType type = SceneWindowDisplayType.Undefined;
                    // An unknown or misspelled name makes TryParse return false, and DisplayType
                    // keeps its current value.
                    if (System.Enum.TryParse<SceneWindowDisplayType>(item.Value, out type))
                    {
                        ((SceneWindow)(m_control)).DisplayType = type;
                    }
                }
            }
            catch
            {
                // Any failure is only reported; cameras already created or changed before the
                // exception stay as they are.
                CReports.ReportInfo("Error: failed to restore active camera positions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
    }
}
