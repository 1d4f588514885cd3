/*
 * Wraps a 3D scene node template, a style whose states each carry a mesh, as an explorer business
 * class. It supplies the display name, icon, rename and delete behavior, drag-and-drop data and
 * project validation. Default templates are read-only and shown under a fixed name.
 * GetDefaultTemplate looks a default template up by its fixed ID in the visualization library and,
 * if it is absent, builds one from an XML skeleton through CreateSnTemplate. Validation walks the
 * template's states; for global variable templates it parses each state name with the nested
 * TriggerValueCheck to find undefined, inverted or overlapping trigger values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ELDENIA.Arena3D.Design; // Library, SceneNodeTemplate
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.DataStore.Engine; // IMember, DataObject
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;

namespace ELDENIA.Arena.Logic
{
    [BusinessClass("ELDENIA.Arena3D.Design.SceneNodeTemplate")]
    public class BCSceneNodeTemplate : BCExplorerBase,
        IDataSourceItem, IProjectValidation
    {
        #region Members -------------------------------------------------------


        /// <summary>
        /// Tag name of the root element of the XML string that CreateDataItem puts on drag-and-drop
        /// items.
        /// </summary>
        public const string TAG_STYLE_TEMPLATE = "sceneNodeTemplate";
        /// <summary>
        /// Name shown in place of the stored name for every template whose IsDefault flag is set.
        /// </summary>
        public const string DEFAULT_STYLE_NAME = "<default style>";
        /// <summary>
        /// Stays null until SetEditorContext receives a window, so GetContextRoot returns null
        /// before that.
        /// </summary>
        private BCSceneNodeTemplateRoot m_EditorContext = null;

        #endregion Members

        #region C'tor ---------------------------------------------------------

        /// <summary>
        /// Wraps the template as an IMember and passes it on to the DataMemberInfo constructor.
        /// </summary>
        public BCSceneNodeTemplate(ELDENIA.Arena3D.Design.SceneNodeTemplate obj) :
            this(new DataMemberInfo((IMember)obj))
        {
        }

        public BCSceneNodeTemplate(DataMemberInfo data) : base(data.Data) { }

        #endregion C'tor

        #region Properties ----------------------------------------------------


        /// <summary>
        /// Hides the base Data and casts it, so the base object must always be a SceneNodeTemplate.
        /// </summary>
        public new ELDENIA.Arena3D.Design.SceneNodeTemplate Data
        {
            get { return (ELDENIA.Arena3D.Design.SceneNodeTemplate)base.Data; }
        }

        #endregion Properties

        #region IBusinessClass Members -------------------------------------

        public override BCExplorerRootBase GetContextRoot()
        {
            return this.m_EditorContext;
        }

        public void SetEditorContext(ELDENIA.ADK.UI.Editors.EditorWindow editorWnd)
        {
            if (editorWnd != null)
            {
                // If the editor window does not implement IActionHistoryContext, the as-cast
                // passes null to the editor root.
                m_EditorContext = new BCSceneNodeTemplateRoot(
                    new VDCStyleClassEditorRoot(this.Data, editorWnd as IActionHistoryContext));
            }
            else
            {
                // Clearing the window also drops the context, so GetContextRoot returns null
                // again.
                m_EditorContext = null;
            }
        }
        /// <summary>
        /// Called by the editor window to populate itself with children.
        /// </summary>
        public override BCExplorerBase[] GetChildren()
        {
            // The template has no child nodes in the explorer.
            return null;
        }

        #endregion //IBusinessClass Members

        #region Overrides of BCExplorerBase

        public override string ExplorerID
        {
            get { return "DocumentExplorerToolWindow"; }
        }

        public override ELDENIA.DataStore.Engine.IMember ParentData
        {
            // Builds a new folder object on each call around the owner, which must be a Library or
            // the cast throws.
            get { return new VDCStyleClassFolder((Library)Data.Owner); }
        }

        public override string IconKey
        {
            get
            {
                // The key comes from the template type, e.g. type Entity gives "entitytemplate".
                string iconKey = Data.Type.ToString().ToLower() + "template";
                if (Data.IsDefault == true)
                {
                    // Default templates use the black-and-white variant of the same picture,
                    // looked up through the graphics service.
                    return
                        GraphicsServiceProvider.Instance.GetBWPictureItem(iconKey).Key;
                }
                return iconKey;
            }
        }

        public override string Name
        {
            get
            {
                // Default templates always show DEFAULT_STYLE_NAME, whatever name is stored.
                if (Data.IsDefault == true)
                {
                    return DEFAULT_STYLE_NAME;
                }
                else
                {
                    return base.Name;
                }
            }
        }

        public override bool IsDeleteEnabled
        {
            get
            {
                // A template that is still used by some object can't be deleted, even when it is
                // valid and editable.
                return (IsStatusValid && IsEditable && this.Data.IsUsed == false);
            }
        }

        public override bool IsRenameEnabled
        {
            get { return IsStatusValid && IsEditable; }
        }

        public override bool Rename(RenameInfo info)
        {
            try
            {
                // Setting the name is expected to throw on an invalid or duplicate name; the catch
                // below reports it and returns false.
                Data.Name = info.NewName;

                // When objects use this template, a link business class is added to the caller's
                // update list so those users show the new name.
                if (Data.IsUsed == true)
                {
                    List<BCExplorerBase> updateList = new List<BCExplorerBase>();

                    if (info.UpdateList != null && info.UpdateList.Length > 0)
                    {
                        // Entries the caller already collected are kept ahead of the link entry.
                        updateList.AddRange(info.UpdateList);
                    }

                    VDCSceneNodeTemplateLink td = new VDCSceneNodeTemplateLink(Data, null);

                    BCBase bctd = CDataAccessServiceProvider.Instance.CreateBusinessClass(td);
                    updateList.Add((BCExplorerBase)bctd);

                    // The list is written back into info, so the caller reads the enlarged list
                    // after a successful rename.
                    info.UpdateList = updateList.ToArray();
                }
                return true;

            }
            catch
            {
                CReports.ReportInfo(
                    "Invalid or non-unique name."
                );
            }

            return false;
        }

        public override bool Delete(DeleteInfo deleteInfo)
        {
            bool isDeleted = false;

            try
            {
                Data.Remove();
                isDeleted = true;

                // The business class adds itself to the delete notification list only after Remove
                // has succeeded.
                List<BCObjectBase> updateList
                    = new List<BCObjectBase>(deleteInfo.DeleteNotificationList);
                updateList.Add(this);

                deleteInfo.DeleteNotificationList = updateList.ToArray();
            }
            catch (Exception ex)
            {
                // A failed Remove is reported, isDeleted stays false and the notification list is
                // left unchanged.
                CReports.ReportError(ex);
            }

            // Runs after the try block whatever its outcome, so IsStatusValid is false from then
            // on.
            this.Status = BusinessClassStatus.Invalid;

            return isDeleted;
        }

        protected bool IsEditable
        {
            get
            {
                // Both conditions are needed: the document must be in edit mode for this template,
                // and the 3D visualization service must allow editing.
                return
                    GetEditMode(CDataAccessServiceProvider.Instance.DocumentPort.DocumentEditMode) == EditMode.EditMode &&
                        Vis3dServiceProvider.Instance.IsEditable();
            }
        }

        public override EditMode GetEditMode(EditMode documentEditMode)
        {
            // Default templates always report ReadMode, so IsEditable, IsRenameEnabled and
            // IsDeleteEnabled are false for them.
            if (Data.IsDefault)
            {
                return EditMode.ReadMode;
            }
            else
            {
                return documentEditMode;
            }
        }
        #endregion //Overrides of BCExplorerBase

        #region Other -------------------------------------------------------

        /// <summary>
        /// Only the four listed object types have a display string; any other value throws
        /// NotSupportedException.
        /// </summary>
        public static string ConvertFromSimulationObjectTypeToString(VDCSimulationObjectType type)
        {
            switch (type)
            {
                case VDCSimulationObjectType.Entity:
                    // Entity maps to "Entity Picture", not to the bare enum name.
                    return "Entity Picture";               
                case VDCSimulationObjectType.Resource:
                    return "Resource";
                case VDCSimulationObjectType.GlobalVariable:
                    return "Global Variable";
                case VDCSimulationObjectType.Transporter:
                    return "Transporter";                
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// One-to-one mapping between the two enums; a scene node type with no counterpart throws
        /// NotImplementedException.
        /// </summary>
        public static VDCSimulationObjectType ConvertFromSceneNodeType2SimulationObjectType(ELDENIA.Arena3D.Design.SceneNodeType type)
        {
            switch (type)
            {
                case ELDENIA.Arena3D.Design.SceneNodeType.Entity:
                    return VDCSimulationObjectType.Entity;
                case ELDENIA.Arena3D.Design.SceneNodeType.Resource:
                    return VDCSimulationObjectType.Resource;
                case ELDENIA.Arena3D.Design.SceneNodeType.GlobalVariable:
                    return VDCSimulationObjectType.GlobalVariable;
                case ELDENIA.Arena3D.Design.SceneNodeType.Transporter:
                    return VDCSimulationObjectType.Transporter;
                default:
                    throw new NotImplementedException();
            }
        }

        private bool IsSceneAutoStartSet()
        {
            // The root of the template must be a Visualization, or the cast throws.
            var designViz = (ELDENIA.Arena3D.Design.Visualization)Data.Root;
            // A missing scene design counts as auto start not set.
            return designViz.SceneDesign != null && designViz.SceneDesign.AutoStart;
        }

        private ELDENIA.ADK.UI.Navigation.NavigationInfo GetNavigationInfo(string stateID)
        {
            // The first segment opens this template's editor window by template ID and the second
            // selects the state by stateID; navigation is cancelled if a segment can't be
            // resolved.
            ELDENIA.ADK.UI.Navigation.NavigationInfo ninfo =
                new ELDENIA.ADK.UI.Navigation.NavigationInfo(new NavigationSegment[] {
                    new NavigationSegment(
                        EditorWindowsServiceProvider.Instance.ID,
                            new NavigationAttribute(NavigationAttributeType.ID, Data.ID)),
                    new NavigationSegment(
                            null,
                                new NavigationAttribute(NavigationAttributeType.ID, stateID)) },
                    NavigationFailureRule.Cancel);
            return ninfo;
        }

        /// <summary>
        /// This method should be called every time the main model metric changes. 
        /// It rescales the state values to match the new metric.
        /// </summary>
        /// <param name="conversionRate"></param>
        public void RescaleObject(double conversionRate)
        {
            // Invalid (e.g. deleted) templates are left untouched.
            if (IsStatusValid)
            {
                var states = Data.States;
                foreach (SceneNodeState state in states)
                {
                    // States without a mesh have nothing to rescale.
                    if (state.Mesh != null)
                    {
                        // Position and scale are multiplied by the same rate, e.g. with rate 0.01
                        // a position of (100, 0, 50) becomes (1, 0, 0.5) and a scale of 1 becomes
                        // 0.01.
                        state.Mesh.Position *= conversionRate;
                        state.Mesh.Scale *= conversionRate;
                    }
                }
            }
        }

        #endregion //Other

        #region "IDataSourceItem"

        public DataItem CreateDataItem()
        {
            DataItem item = DtoHelper.CreateDataItem(this);
            // The payload is a string, not an object reference.
            item.DataType = DataItemType.String;
            item.DataID = Data.ID;
            // Gives e.g. "<sceneNodeTemplate><name>My
            // Style</name><type>Entity</type></sceneNodeTemplate>"; a default template carries
            // DEFAULT_STYLE_NAME, since Name is used.
            item.Data = string.Format("<{0}><name>{1}</name><type>{2}</type></{0}>", TAG_STYLE_TEMPLATE, Name, Data.Type);
            return item;
        }

        public DragDropEffects GetSourceEffects()
        {
            // A drag from this item offers copy and link but not move.
            return DragDropEffects.Copy | DragDropEffects.Link;
        }

        /// <summary>
        /// Adds numeric bounds and validity checks to a trigger value parsed from a state name, for
        /// use by ValidateDesign.
        /// </summary>
        public class TriggerValueCheck : TriggerValue
        {
            /// <summary>
            /// True if any of the values(Fixed or Range) is defined with valid values.
            /// </summary>
            public bool IsDoubleValue { get; private set; }

            /// <summary>
            /// Range lower value if this is range trigger value
            /// </summary>
            public double lBound { get; private set; }
            /// <summary>
            /// Range upper value if this is range trigger value
            /// </summary>
            public double uBound { get; private set; }


            public TriggerValueCheck(string name)
                : base(name)
            {
                // Any type other than Range or Fixed, or an unparsable Fixed value, leaves
                // IsDoubleValue false and both bounds at 0.
                IsDoubleValue = false;
                switch (Type)
                {
                    case TriggerValueType.Range:
                        lBound = Min;
                        uBound = Max;
                        // Range values always count as numeric, even when Min is above Max;
                        // IsInvalidRangeDefined tells that case apart.
                        IsDoubleValue = true;
                        break;
                    case TriggerValueType.Fixed:
                        double value;
                        
                        //try to parse the value
                        if (double.TryParse(this.Value, out value))
                        {
                            // A fixed value is treated as a range of one point, e.g. "Fixed(3)"
                            // gives lBound = uBound = 3.
                            lBound = uBound = value;
                            IsDoubleValue = true;
                        }
                        break;
                }
            }

            ///<returns>Returns true if range is overlapping with another specified range</returns>
            public bool IsOverlappingWith(TriggerValueCheck tv)
            {
                bool retVal = false;
                // Only the other value's range is checked for inversion; ValidateDesign calls this
                // only after it has ruled out inversion on this value.
                if (this.IsDoubleValue && tv.IsDoubleValue && !tv.IsInvalidRangeDefined)
                {
                    //the start or the end of other range lays inside this range
                    if ((lBound >= tv.lBound && lBound <= tv.uBound)
                        || (tv.lBound >= lBound && tv.lBound <= uBound))
                    {
                        retVal = true;
                    }
                }
                return retVal;
            }
            /// <returns>CHecks the validity of the range. If left bound is bigger than right bound then it is invalid</returns>
            public bool IsInvalidRangeDefined
            {
                get
                {
                    // Range types always have IsDoubleValue true, so this is true just when Min >
                    // Max, e.g. "Range(5, 1)".
                    return IsDoubleValue && Type == TriggerValueType.Range && Min > Max;
                }
            }
            public bool IsUndefinedValue
            {
                get
                {
                    // A Fixed value with empty or blank content is undefined; other types never
                    // are.
                    if (this.Type == TriggerValueType.Fixed && string.IsNullOrWhiteSpace(this.Value))
                    {
                        return true;
                    }
                    return false;
                }
            }
        }

        public bool ValidateDesign(ProjectValidationScope scope, ref List<TaskListItemBase> items)
        {

            bool retVal = true;
            var designViz = (ELDENIA.Arena3D.Design.Visualization)Data.Root;
            // Default templates are never validated, and the method returns true for them.
            if (!this.Data.IsDefault)
            {
                // Outside System scope, a template is checked only when it is used and the scene
                // starts automatically.
                if (scope == ProjectValidationScope.System || (Data.IsUsed && IsSceneAutoStartSet()))
                {
                    // Meshes that point to this application resource file are the built-in meshes
                    // for the template's type.
                    string appResourceID = GraphicResourceProvider.GetApplicationResourceFileIdBySceneNodeType(Data.Type);

                    //check the default meshes of states
                    SceneNodeState sns;
                    SceneNodeTemplateStates states = Data.States;
                    List<string> overlappingValues = null;
                    if (Data.Type == ELDENIA.Arena3D.Design.SceneNodeType.GlobalVariable)
                    {
                        // The list exists only for global variable templates, so the overlap
                        // warning at the end can only be raised for them.
                        overlappingValues = new List<string>();
                    }

                    for (int i = 0; i < states.Count; i++)
                    {
                        sns = states[i];

                        //check if this state is using default mesh
                        if (sns.Mesh == null || sns.Mesh.ResourceFileID == appResourceID)
                        {
                            // A state with no mesh at all is reported the same way as one using
                            // the built-in mesh.
                            items.Add(ELDENIA.Arena.UI.Visualization.ValidationHelper.CreateWarning(
                                   this.GetNavigationInfo(sns.ID), "W_SCENENODESTATE_DEFAULT_MESH_USE_2", new string[] { sns.Name, this.Data.Name }));
                        }

                        //check if the mesh animation speed is >= frame rate of the scene
                        if (sns.Mesh != null && sns.Mesh.Animation != null && designViz.SceneDesign != null && sns.Mesh.Animation.Speed > designViz.SceneDesign.FrameRate)
                        {
                            items.Add(ELDENIA.Arena.UI.Visualization.ValidationHelper.CreateWarning(
                                   this.GetNavigationInfo(sns.ID), "W_SCENENODESTATE_ANIMATION_SPEED_TOO_HIGH_2", new string[] { sns.Name, this.Data.Name }));
                        }

                        //validate trigger value
                        if (Data.Type == Arena3D.Design.SceneNodeType.GlobalVariable)
                        {
                            // The state name itself holds the trigger value, in the form written
                            // by TriggerValue.ToString, e.g. "Range(0, 10)".
                            var trigValue = new TriggerValueCheck(sns.Name);
                            if (trigValue.IsUndefinedValue)
                            {
                                items.Add(ELDENIA.Arena.UI.Visualization.ValidationHelper.CreateError(
                                    GetNavigationInfo(sns.ID), "E_SCENENODESTATE_UNDEFINED_VALUE_2", new string[] { sns.Name, Data.Name }));
                                // Errors make the result false; the warnings above leave it
                                // unchanged.
                                retVal = false;
                            }
                            else if (trigValue.IsDoubleValue)
                            {
                                if (trigValue.IsInvalidRangeDefined)
                                {
                                    items.Add(ELDENIA.Arena.UI.Visualization.ValidationHelper.CreateError(
                                        GetNavigationInfo(sns.ID), "E_SCENENODESTATE_INVALID_RANGE_2", new string[] { sns.Name, Data.Name }));
                                    retVal = false;
                                }
                                else
                                {
                                    SceneNodeState sns2;
                                    // Starting at i + 1 compares each pair of states once, so N
                                    // states give at most N*(N-1)/2 entries.
                                    for (int j = i + 1; j < states.Count; j++)
                                    {
                                        sns2 = states[j];
                                        var trigValue2 = new TriggerValueCheck(sns2.Name);
                                        if (trigValue.IsOverlappingWith(trigValue2))
                                        {
                                            overlappingValues.Add(string.Format("{0} and {1}", sns.Name, sns2.Name));
                                        }
                                    }

                                }
                            }
                        }
                    }

                    // All overlapping pairs go into a single warning that points at the template
                    // itself rather than at a state.
                    if (overlappingValues != null && overlappingValues.Count >0)
                    {
                        //overlapping trigger values found
                        items.Add(ELDENIA.Arena.UI.Visualization.ValidationHelper.CreateWarning(
                        GetNavigationInfo(this.Data.ID), "W_SCENENODESTATE_OVERLAPPING_TRIGGER_VALUES_2", 
                        new string[] { this.Data.Name, string.Join(", ", overlappingValues.ToArray()) }));
                    }
                }
            }
            return retVal;
        }
        public bool ValidateRuntime(ref List<TaskListItemBase> items)
        {
            // Close all the editorws associated with this business class.
            EditorWindowsCollection editorWindows = EditorWindowsServiceProvider.Instance.EditorWindows;
            // Walks from the end, so the loop keeps working if closing an editor takes it out of
            // the collection.
            for (int i = editorWindows.Count - 1; i >= 0; i--)
            {
                ELDENIA.ADK.UI.Editors.EditorWindow editorWindow = editorWindows[i];
                if (editorWindow.DataObject != null && editorWindow.DataObject.ID == this.ID)
                    editorWindow.CloseEditor(false);
            }
            // Never reports a problem; its only effect is closing the editors open on this
            // template.
            return true;
        }

        public static ELDENIA.Arena3D.Design.SceneNodeTemplate GetDefaultTemplate(ELDENIA.Arena3D.Design.Scene scene, VDCSimulationObjectType objectType)
        {
            string templateName;
            ELDENIA.Arena3D.Design.SceneNodeTemplate template = null;
            // The scene's owner must be a Visualization; its library holds the templates.
            ELDENIA.Arena3D.Design.Library lib = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;

            switch (objectType)
            {
                case VDCSimulationObjectType.Entity:
                    // The lookup is by the fixed ID that CreateSnTemplate writes into the
                    // skeleton, so a template created once is found on later calls.
                    template = lib.Templates["33_DEFAULT_ENTITY"];
                    templateName = "_Default Entity Style";
                    break;
                case VDCSimulationObjectType.Resource:
                    template = lib.Templates["33_DEFAULT_RESOURCE"];
                    templateName = "_Default Resource Style";
                    break;
                case VDCSimulationObjectType.GlobalVariable:
                    template = lib.Templates["33_DEFAULT_GLOBAL"];
                    templateName = "_Default Global Variable Style";
                    break;
                // Transporter and any other type have no default template and throw.
                default:
                    throw new Exception(string.Format(@"There is no default template for object type ='{0}'.", objectType));
            }

            if (template == null)
            {
                // Passing true for preserveIDs is what lets the fixed ID be found by the lookup
                // above on the next call.
                template = CreateSnTemplate(scene, objectType, templateName, true);
            }
            return template;
        }

        public static ELDENIA.Arena3D.Design.SceneNodeTemplate CreateSnTemplate(ELDENIA.Arena3D.Design.Scene scene, VDCSimulationObjectType objectType, string name, bool preserveIDs)
        {
            ELDENIA.Arena3D.Design.SceneNodeTemplate template = null;
            ELDENIA.Arena3D.Design.Library lib = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;

            string templateXml = null;
            string resID = null;
            switch (objectType)
            {
                case VDCSimulationObjectType.Resource:
                    // Resource skeleton with four states, Idle, Busy, Inactive and Failed, each
                    // with mesh index 0 to 3; {ID} is filled here, {NAME} and {RESFILE_ID} below.
                    templateXml = @"<?xml version='1.0' encoding='utf-16'?>
<SceneNodeTemplate>
  <ID>{ID}</ID>
  <Name>{NAME}</Name>
  <Type>Resource</Type>
  <IsDefault>True</IsDefault>
  <States>
    <SceneNodeState>
      <ID>49_RES_STATE_0</ID>
      <Name>Idle</Name>
      <Mesh>
        <ID>20_RES_IDLE</ID>
        <Index>0</Index>
        <Position>0|0|0</Position>
        <Rotation>0|0|0</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
    <SceneNodeState>
      <ID>49_RES_STATE_1</ID>
      <Name>Busy</Name>
      <Mesh>
        <ID>20_RES_BUSY</ID>
        <Index>1</Index>
        <Position>0|0|0</Position>
        <Rotation>0|0|0</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
    <SceneNodeState>
      <ID>49_RES_STATE_2</ID>
      <Name>Inactive</Name>
      <Mesh>
        <ID>20_RES_INACTIVE</ID>
        <Index>2</Index>
        <Position>0|0|0</Position>
        <Rotation>0|0|0</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
    <SceneNodeState>
      <ID>49_RES_STATE_3</ID>
      <Name>Failed</Name>
      <Mesh>
        <ID>20_RES_FAILED</ID>
        <Index>3</Index>
        <Position>0|0|0</Position>
        <Rotation>0|0|0</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
  </States>
</SceneNodeTemplate>".Replace("{ID}", "33_DEFAULT_RESOURCE");
                    // Every state mesh of the new template points at the application resource file
                    // for its object type.
                    resID = GraphicResourceProvider.GetApplicationResourceFileIdByType(ApplicationGraphicResourceType.Resource);
                    break;
                case VDCSimulationObjectType.Entity:
                    // Entity skeleton with a single state and one mesh at index 0.
                    templateXml = @"<?xml version='1.0' encoding='utf-16'?>
<SceneNodeTemplate>
  <ID>{ID}</ID>
  <Name>{NAME}</Name>
  <Type>Entity</Type>
  <IsDefault>True</IsDefault>
  <States>
    <SceneNodeState>
      <ID>49_ENT_STATE_0</ID>
      <Name>Image</Name>
      <Mesh>
        <ID>20_ENT_TRA</ID>
        <Index>0</Index>
        <Position>0|0|0</Position>
        <Rotation>0|0|0</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
  </States>
</SceneNodeTemplate>".Replace("{ID}", "33_DEFAULT_ENTITY");
                    resID = GraphicResourceProvider.GetApplicationResourceFileIdByType(ApplicationGraphicResourceType.Entity);
                    break;
                case VDCSimulationObjectType.GlobalVariable:
                    // Global variable skeleton with one state named "Default", which TriggerValue
                    // reads as the Default trigger type.
                    templateXml = @"<?xml version='1.0' encoding='utf-16'?>
<SceneNodeTemplate>
  <ID>{ID}</ID>
  <Name>{NAME}</Name>
  <Type>GlobalVariable</Type>
  <IsDefault>True</IsDefault>
  <States>
    <SceneNodeState>
      <ID>49_GVAR_STATE_0</ID>
      <Name>Default</Name>
      <Mesh>
        <ID>20_GLO_1</ID>
        <Index>0</Index>
        <Position>0|0|0</Position>
        <Rotation>0|0|0</Rotation>
        <Scale>1</Scale>
        <ResourceFile>{RESFILE_ID}</ResourceFile>
      </Mesh>
    </SceneNodeState>
  </States>
</SceneNodeTemplate>".Replace("{ID}", "33_DEFAULT_GLOBAL");
                    resID = GraphicResourceProvider.GetApplicationResourceFileIdByType(ApplicationGraphicResourceType.GlobalVariable);
                    break;
                default:
                    throw new Exception(string.Format(@"There is no default template for object type ='{0}'.", objectType));
            }

            if (templateXml != null)
            {
                int count = 1;
                // The given name gets the suffix 1, e.g. "_Default Resource Style" becomes
                // "_Default Resource Style 1".
                string tempName = string.Format("{0} {1}", name, count++);

                templateXml = templateXml.Replace("{NAME}", tempName);
                templateXml = templateXml.Replace("{RESFILE_ID}", resID);
                // preserveIDs is passed on to the library, which decides whether the skeleton's
                // fixed IDs are kept.
                template = lib.Templates.AddFromXmlTemplate(templateXml, preserveIDs);
                var tempBc = ELDENIA.ADK.UI.Services.CDataAccessServiceProvider.Instance.CreateBusinessClass(new VDCStyleClassFolder(lib));
                ELDENIA.ADK.UI.States.DataAccess_ObjectModified modified = new ELDENIA.ADK.UI.States.DataAccess_ObjectModified(tempBc, ELDENIA.ADK.UI.ModificationType.Inserted);
                // Announces an insert on the library's style folder through the state service, so
                // listeners on that folder can pick up the new template.
                ELDENIA.ADK.UI.Services.CStateServiceProvider.Instance.SetState(modified);
            }
            return template;
        }

        #endregion
    }
}
