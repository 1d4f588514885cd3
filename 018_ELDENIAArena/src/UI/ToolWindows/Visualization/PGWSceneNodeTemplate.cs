/*
 * Property-grid wrapper for a scene node template. It shows the template's name and type in the
 * "Basic" category, and only the name can be edited. Renaming a template that is in use publishes
 * a modification state for a link wrapper around it. The template data is cached when the wrapper
 * is built. Default templates get a read-only name.
 */
using System;
using System.ComponentModel;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.Logic;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.UI.Visualization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PropertyWrapperClassAttribute("ELDENIA.Arena3D.Design.SceneNodeTemplate")]
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWSceneNodeTemplate")]
    public class PGWSceneNodeTemplate : PGWBase
    {
        public PGWSceneNodeTemplate(BCSceneNodeTemplate bcObj, bool readOnly)
            : base(bcObj, readOnly)
        {
            // Caches the wrapped template so every property reads the same object. This must run
            // before the IsDefault check below, which reads it through Data.
            _data = (SceneNodeTemplate)m_BCBaseObject.UnderlyingData;
            // Default templates keep their name, so the grid marks the Name descriptor read-only.
            if (Data.IsDefault)
                PropertyDescriptors["Name"].ReadOnlyFlag = true;
        }

        private ELDENIA.Arena3D.Design.SceneNodeTemplate Data
        {
            get
            {
                return _data;
            }
        }

        [System.ComponentModel.Category("Basic")]
        public string Name
        {
            get
            {
                return Data.Name;
            }
            set
            {
                // Assigning the same name again is ignored, so no change notification and no state
                // is raised.
                if (Data.Name != value)
                {
                    Data.Name = value;
                    OnNameChanged();
                }
            }
        }

        /// <summary>
        /// Read-only. The grid shows the enum through a converter whose display names come from the
        /// SceneNodeTypeEnumValues resource.
        /// </summary>
        [System.ComponentModel.Category("Basic")]
        [System.ComponentModel.TypeConverter(typeof(CustomEnumConverter))]
        [TypeConverterResource("ELDENIA.Arena.UI.Visualization.DataProperties.SceneNodeTypeEnumValues", typeof(ELDENIA.Arena.UI.ToolWindows.Visualization.PGWSceneNodeTemplate))]
        public SceneNodeType Type
        {
            get
            {
                return Data.Type;
            }
        }
        protected override void OnNameChanged()
        {
            base.OnNameChanged();

            // Only templates that are in use announce the rename. The template goes into a link
            // wrapper with a null second argument, that wrapper is turned into a business class,
            // and an object-modified state is set for it. The base notification always runs first.
            if (Data.IsUsed)
            {
                var vdc = new VDCSceneNodeTemplateLink(Data, null);
                var bc = CDataAccessServiceProvider.Instance.CreateBusinessClass(vdc);
                var state = new DataAccess_ObjectModified(bc);
                CStateServiceProvider.Instance.SetState(state);
            }
        }

        private SceneNodeTemplate _data;
    }
}
