using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// The scene of a visualization in the explorer; the scene window is its editor.
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.Scene")]
    public class BCScene : BCExplorerBase
    {
        public BCScene(Scene obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCScene(DataMemberInfo data)
            : base(data.Data)
        {
        }

        public new Scene Data
        {
            get { return (Scene)UnderlyingData; }
        }

        /// <summary>
        /// The scene's name in the explorer: that of its explorer root (the scene data has no name).
        /// </summary>
        public override string Name
        {
            get { return BCSceneRoot.UI_NAME; }
        }

        public override string IconKey
        {
            get { return "scene"; }
        }

        /// <summary>
        /// The scene's views configuration (its view layout).
        /// </summary>
        public override BCExplorerBase[] GetChildren()
        {
            return new BCExplorerBase[] { new BCViewConfig(Data.Config) };
        }

        public override IMember ParentData
        {
            get { return Data.Owner as IMember; }
        }

        /// <summary>
        /// The scene root of the scene window that edits the scene (the root of the editor explorer and of the
        /// toolbox), as a style class's context is its editor's root.
        /// </summary>
        public override BCExplorerRootBase GetContextRoot()
        {
            foreach (ADK.UI.Editors.EditorWindow editor in ADK.UI.Services.EditorWindowsServiceProvider.Instance.EditorWindows.GetEditorsByDataObject(this))
            {
                ELDENIA.Arena.UI.Visualization.SceneWindow window = editor as ELDENIA.Arena.UI.Visualization.SceneWindow;
                if (window != null && window.SceneObjectManager != null)
                    return window.BCScene;
            }
            return base.GetContextRoot();
        }
    }
}
