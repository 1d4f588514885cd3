/*
 * Shows a scene node template in a property grid and applies each edit to every state of the
 * template at once. The constructor reads the template from the business object's editor root and
 * builds an AllStatesInfo snapshot that merges mesh file, scale, position and rotation across all
 * states. Getters read that snapshot, and OnRefreshContent rebuilds it. The File, Position,
 * Rotation and Scale setters capture one StateParams per state before editing, then pass a 'Do'
 * and a 'Fallback' delegate to History.DoAction so the edit can be reverted from the captured
 * values. MergedVector and MergedVectorConverter let one grid row show and edit the X, Y and Z of
 * every state's vector together.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Reflection;
using System.Linq;
using System.IO;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Views;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Dialogs.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Visualization.Dialogs;


namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
  /// <summary>
  /// PropertyDescriptors, History and PROPERTY_NAME are inherited from PGWStyleClassBase; this
  /// class only toggles read-only flags and wires setters into the history.
  /// </summary>
  [PropertyWrapperClass("ELDENIA.Arena.Logic.VDCStyleClassEditorRoot")]
  [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWSceneNodeTemplateRoot")]
  public class PGWSceneNodeTemplateRoot : PGWStyleClassBase
  {
        #region Constants
        /// <summary>
        /// These names are used both as keys into PropertyDescriptors and as the names sent with
        /// change notifications, and they match the public property names declared below.
        /// </summary>
        public const string PROPERTY_FILE = "File";        
        public const string PROPERTY_POSITION = "Position";
        public const string PROPERTY_ROTATION = "Rotation";
        public const string PROPERTY_SCALE = "Scale";
        #endregion

        #region Member Variables
        /// <summary>
        /// The template being edited, taken from the editor root in the constructor; Data returns
        /// it and all setters write through it.
        /// </summary>
        private SceneNodeTemplate _data;
        /// <summary>
        /// The business object whose AllSingleStates supplies the per-state objects that every edit
        /// loops over.
        /// </summary>
        private BCSceneNodeTemplateRoot _bcObj;
        /// <summary>
        /// Merged view of all states; the getters read only this cache, so it must be rebuilt after
        /// any change to state meshes or the grid shows old values.
        /// </summary>
        private AllStatesInfo _AllStates;
        #endregion
       
        #region Construction and Initializing
        /// <summary>
        /// Sets up the fields before touching any descriptor, because
        /// SetEnableStatusForLayoutProperties reads _AllStates.
        /// </summary>
        public PGWSceneNodeTemplateRoot(BCSceneNodeTemplateRoot bcObj, Boolean readOnly)
          : base(bcObj.HistoryContext, readOnly)
        {
            // The cast requires UnderlyingData to be a VDCStyleClassEditorRoot; any other type
            // throws an InvalidCastException here.
            _data = ((VDCStyleClassEditorRoot)bcObj.UnderlyingData).RelatedDataObject;
            _bcObj = bcObj;
            // AllStatesInfo reads every state immediately and throws if the template is null.
            _AllStates = new AllStatesInfo(_data);

            // A default template gets name, file and layout locked outright; any other template
            // only has its layout rows locked or unlocked depending on whether some state still
            // uses an application resource mesh.
            if (Data.IsDefault)
            {
                // For HIDDEN
                this.PropertyDescriptors[PROPERTY_NAME].ReadOnlyFlag = true;
                
                // For Animation
                this.PropertyDescriptors[PROPERTY_FILE].ReadOnlyFlag = true;

                // For Layout
                this.PropertyDescriptors[PROPERTY_POSITION].ReadOnlyFlag = true;
                this.PropertyDescriptors[PROPERTY_ROTATION].ReadOnlyFlag = true;
                this.PropertyDescriptors[PROPERTY_SCALE].ReadOnlyFlag = true;
            }
            else 
                SetEnableStatusForLayoutProperties();
        }
        #endregion        

        #region Access
        [Browsable(false)]
        public SceneNodeTemplate Data { get { return _data; } }

        /// <summary>
        /// The grid caption follows the template name, so a Name edit changes it on the next
        /// refresh.
        /// </summary>
        public override string DisplayName { get { return _data.Name; } }

        [Browsable(false)]
        public BCSceneNodeTemplateRoot BCObject { get { return _bcObj; } }

        /// <summary>
        /// Returns null here; the business object is reachable through BCObject.
        /// </summary>
        [Browsable(false)]
        public override ELDENIA.ADK.UI.BusinessClasses.BCBase DataObject { get { return null; } }
        #endregion

        #region Updating & Notifying
        /// <summary>
        /// The snapshot is rebuilt before the base refresh so the grid reads current merged values.
        /// </summary>
        protected override void OnRefreshContent()
        {
            _AllStates.RefreshProperties();
            base.OnRefreshContent();
        }

        /// <summary>
        /// Refreshes first so the merged snapshot is current, then publishes a
        /// DataAccess_ObjectModified state carrying the modification type and the changed property
        /// name through the state service.
        /// </summary>
        protected override void OnPropertyChanged(ELDENIA.ADK.UI.BusinessClasses.PropertyChangedArgs args)
        {
            OnRefreshContent();

            DataAccess_ObjectModified dataAccessState =
                new DataAccess_ObjectModified(this.BCObject, args.ModificationType);
            dataAccessState.ChangedProperty = args.PropertyName;
            CStateServiceProvider.Instance.SetState(dataAccessState);
        }

        /// <summary>
        /// Left empty, so descriptor-based change callbacks do nothing; changes are reported
        /// through the PropertyChangedArgs overload.
        /// </summary>
        protected override void OnPropertyChanged(System.ComponentModel.PropertyDescriptor propertyDescriptor, System.ComponentModel.PropertyDescriptor parentPropertyDescriptor)
        {
        }
        #endregion

        #region Methods

        /// <summary>
        /// Create List of States, that current for Scene element of this SceneNodeTemplate
        /// </summary>
        private StateParams[] CreateCurrentStatesParams()
        {
            // Captures one StateParams per state in AllSingleStates order; the Fallback delegates
            // index this array by position, so it only restores correctly while the state order
            // and count stay the same.
            var states = this.BCObject.AllSingleStates;
            var statesParams = new StateParams[states.Length];
            for (Int32 i = 0; i < states.Length; i++)
            {
                BCSceneNodeState state = states[i];
                // Each StateParams is built from the state data and later read back for
                // ResourceFileID, Scale, Position, Rotation and the animation settings.
                statesParams[i] = new StateParams(state.Data);
            }

            return statesParams;
        }

        /// <summary>
        /// Locks Position, Rotation and Scale when any state uses an application resource mesh, and
        /// unlocks them otherwise; called by the constructor and after each file change or undo.
        /// </summary>
        private void SetEnableStatusForLayoutProperties()
        {
            if (this._AllStates.ContainsUnassignedState)
            {
              this.PropertyDescriptors[PROPERTY_POSITION].ReadOnlyFlag = true;
              this.PropertyDescriptors[PROPERTY_ROTATION].ReadOnlyFlag = true;
              this.PropertyDescriptors[PROPERTY_SCALE].ReadOnlyFlag = true;
            }
            else 
            {
              this.PropertyDescriptors[PROPERTY_POSITION].ReadOnlyFlag = false;
              this.PropertyDescriptors[PROPERTY_ROTATION].ReadOnlyFlag = false;
              this.PropertyDescriptors[PROPERTY_SCALE].ReadOnlyFlag = false;
            }
        }
        #endregion

        #region Basic

        /// <summary>
        /// The setter does nothing when the new name equals the current one, so retyping the same
        /// name raises no notification and no OnNameChanged call.
        /// </summary>
        [Category("Basic")]
        public String Name
        {
            get { return Data.Name; }
            set
            {
                if (Data.Name != value)
                {
                    Data.Name = value;
                    OnPropertyChanged(new PropertyChangedArgs(PGWSceneNodeTemplateRoot.PROPERTY_NAME));
                    OnNameChanged();
                }
            }
        }
        /// <summary>
        /// Read-only; the same Type is used to pick the default mesh when File is set to an empty
        /// value.
        /// </summary>
        [Category("Basic")]
        public ELDENIA.Arena3D.Design.SceneNodeType Type
        {
            get { return this.Data.Type; }
        }
        #endregion

        #region Animation 

        /// <summary>
        /// The setter treats the two browse entries specially and treats any other text as the name
        /// of a graphic resource in the visualization library.
        /// </summary>
        [LibraryFileConverterParameters(ResourceType.Mesh)]
        [TypeConverter(typeof(LibraryFileConverter))]
        [Category("Basic (all)")]
        public String File
        {
            get
            {
                // AllStatesInfo leaves File null when states disagree, so mixed templates show an
                // empty File cell.
                if (this._AllStates.File == null)
                  return null;

                return this._AllStates.File.Name;
            }
            set
            {
                // The browse entry opens a file editor; a cancelled dialog returns null and
                // nothing changes. An empty result assigns the default application mesh for the
                // template's scene node type.
                if (value == "<Browse folders...>")
                {
                  // The provider is passed as both the context and the service provider to the
                  // editor, keyed by the File property name.
                  var p = new HistorySnapshotUITypeEditor.EditValueProvider(PGWSceneNodeTemplateRoot.PROPERTY_FILE);
                  var editor = new ThreeDimensionalImageFileNameEditor();

                  if (editor != null)
                  {
                    // A cancelled editor returns null and the setter leaves before any progress
                    // label or state change.
                    var filename = editor.EditValue(p, p, null);
                    if (filename == null) return;

                    value = filename as String;
                  }

                  // The assignment runs inside CProgress.ShowLabel, and the finally block resets
                  // the cursor even when a check below throws.
                  CProgress.ShowLabel(new ProgressCallback(progress =>
                  {
                    try
                    {
                      progress.Cursor = Cursors.WaitCursor;
                      progress.Label = "Assigning image...";

                      if (String.IsNullOrEmpty(value))
                      {
                        this.ActionFileToAll(GraphicResourceProvider.GetApplicationResourceFileIdBySceneNodeType(Data.Type));
                      }
                      else
                      {
                        // A path that no longer exists throws before anything is added to the
                        // library.
                        FileInfo fileInfo = new FileInfo(value);
                        if (!fileInfo.Exists)
                          throw new Exception(String.Format("Source file '{0}' doesn't exist.", value));

                        // The extension is lowercased before the comparison, so a file named
                        // Model.FBX is tested as ".fbx" against MESH_EXTENSIONS_SUPPORTED.
                        string fileExtension = fileInfo.Extension.ToLower();
                        if (!EnumerableExtensions.Any<string>(GraphicResourceProvider.MESH_EXTENSIONS_SUPPORTED, s => fileExtension == s))
                          throw new Exception(String.Format("The source file type '{0}' isn't supported graphic format.", fileExtension));

                        // The file is added to the library first and its ID is passed to the
                        // one-argument ActionFileToAll, which looks the ID up again in the
                        // template owner's library.
                        ResourceFile file = GraphicResourceProvider.Instance.AddFileToLibrary(value);
                        this.ActionFileToAll(file.ID);
                      }
                    }
                    finally
                    {
                      progress.Cursor = Cursors.Default;
                    }
                  }));
                  // Returns so the browse entry text itself is never treated as a resource name
                  // below.
                  return;
                }
                else if (value == "<Browse library...>")
                {
                  // The library browser is limited to mesh resources; only an OK result assigns
                  // anything.
                  LibraryBrowserDialog lbd = new LibraryBrowserDialog(ResourceType.Mesh);
                  if (lbd.ShowDialog() == DialogResult.OK)
                  {
                    CProgress.ShowLabel(new ProgressCallback(progress =>
                    {
                      try
                      {
                        progress.Cursor = Cursors.WaitCursor;
                        progress.Label = "Assigning image...";

                        value = lbd.SelectedItem.Name;
                        // If the selected item's data is not a LibraryResource, no file is
                        // assigned, but the dialog is still disposed.
                        LibraryResource resource = lbd.SelectedItem.Data as LibraryResource;
                        if (resource != null)
                        {
                          ResourceFile file = GraphicResourceProvider.Instance.AddFileToLibrary(resource);
                          this.ActionFileToAll(file.ID);
                        }

                        // On the OK path the dialog is disposed inside the callback, after its
                        // selection has been read.
                        lbd.Dispose();
                      }
                      finally
                      {
                        progress.Cursor = Cursors.Default;
                      }
                    }));
                    // Returns so the dispose call below runs only when the dialog was not
                    // confirmed.
                    return;
                  }

                  // On cancel the dialog is disposed here and the states stay as they were.
                  lbd.Dispose();
                }
                else
                {
                  // Any other text is looked up by name; an unknown name leaves every state
                  // unchanged without an error.
                  CProgress.ShowLabel(new ProgressCallback(progress =>
                  {
                    try
                    {
                      progress.Cursor = Cursors.WaitCursor;
                      progress.Label = "Assigning image...";

                      // Data.Root must be a Visualization for this cast; its library's graphic
                      // resources are searched by name.
                      ResourceFile file = ((ELDENIA.Arena3D.Design.Visualization)Data.Root).Library.GraphicResources.GetByName(value);
                      if (file != null)
                        this.ActionFileToAll(file.ID);
                    }
                    finally
                    {
                      progress.Cursor = Cursors.Default;
                    }
                  }));
                }
            }
        }

        /// <summary>
        /// Looks the ID up in the owner library, snapshots the states, and calls the full overload
        /// with sendNotificationByItem false so one template-level notification replaces the
        /// per-state ones; any exception from the lookup or the action is swallowed.
        /// </summary>
        void ActionFileToAll(string resFileID)
        {
          ResourceFile file = null;
          // The template's Owner must be a Library for this cast to succeed.
          Library library = (Library)Data.Owner;

          try
          {
              // The main window shows the wait cursor for the lookup and the history action, and
              // the finally block restores it.
              CServiceManager.Instance.Parent.Cursor = Cursors.WaitCursor;
              file = library.GraphicResources[resFileID];
              if (file != null)
              {
                StateParams[] oldStatesParams = this.CreateCurrentStatesParams();
                ActionFileToAll(file.ID, oldStatesParams, false);
              }
          }
          catch {}
          finally
          {
              CServiceManager.Instance.Parent.Cursor = Cursors.Default;
          }
        }

        /// <summary>
        /// Registers the change with the history; callers pass the snapshot taken before the change
        /// so the Fallback can restore it. With the default sendNotificationByItem true, each
        /// state's grid object reports its own update and the template raises nothing itself.
        /// </summary>
        public void ActionFileToAll(string resFileID, StateParams[] oldStatesParams, bool sendNotificationByItem = true)
        {
            this.History.DoAction(s =>
            {   // 'Do' action
                SceneNodeTemplate style = this.Data;
                Library library = (Library)style.Owner;
                ResourceFile file = null;
                try
                {
                    // The indexer lookup is wrapped because an unknown ID can throw; the file then
                    // stays null and the 'Do' action returns false without touching any state.
                    file = library.GraphicResources[resFileID];
                }
                catch { }
                if (file != null)
                {
                    // A file with undefined units keeps a scale of 1.0; otherwise the scale is the
                    // conversion rate between the scene's base unit and the file's units.
                    Double scale = 1.0;
                    if (file.Units != UnitType.Undefined)
                    {
                        // The document root must be a BCVisualization; its scene design supplies
                        // the base unit.
                        BCVisualization virtualization = (BCVisualization)CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot;
                        scale = GraphicResourceProvider.GetUnitConversionRate(virtualization.Data.SceneDesign.BaseUnit, file.Units);
                    }
                    // for all states
                    foreach (BCSceneNodeState stateBC in this.BCObject.AllSingleStates)
                    {
                        // Every state gets the new file and computed scale, with position and
                        // rotation reset to Vector.Empty and any animation removed.
                        SceneNodeState stateData = stateBC.Data;
                        // change data
                        stateData.Mesh.ResourceFile = file;
                        stateData.Mesh.Scale = scale;
                        stateData.Mesh.Position = Vector.Empty;
                        stateData.Mesh.Rotation = Vector.Empty;
                        // remove animation from current state
                        if (stateData.Mesh.Animation != null)
                            stateData.Mesh.RemoveAnimation();
                        // set Property for state
                        stateBC.PGWObject.UpdateProperties(stateData, PGWSceneNodeTemplateRoot.PROPERTY_FILE, sendNotificationByItem);
                    }
                    // The snapshot and lock state are refreshed once after the loop, because the
                    // new file may or may not be an application resource.
                    this._AllStates.RefreshProperties();
                    this.SetEnableStatusForLayoutProperties();

                    // When per-state notifications are off, a single File notification goes out
                    // from the template instead.
                    if (!sendNotificationByItem)
                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_FILE);

                    // True only when the file was found and applied; false when the lookup failed.
                    return true;

                }

                return false;
            },
            s =>
            {   // 'Fallback' action
                // Restores each state from oldStatesParams by index, including scale, position,
                // rotation and any animation settings.
                SceneNodeTemplate style = Data;
                Library library = (Library)style.Owner;
                ResourceFile file;
                BCSceneNodeState[] states = this.BCObject.AllSingleStates;

                // for all states
                for (Int32 i = 0; i < states.Length; i++)
                {
                    BCSceneNodeState stateBC = states[i];
                    SceneNodeState stateData = stateBC.Data;
                    // If there are more states than captured params, the loop stops and returns
                    // false, with states before index i already restored.
                    if (i >= oldStatesParams.Length)
                        return false;

                    StateParams oldParams = oldStatesParams[i];
                    // return to old data
                    file = null;
                    try
                    {
                        // A captured resource ID that is no longer in the library ends the restore
                        // with false at that state.
                        file = library.GraphicResources[oldParams.ResourceFileID];
                    }
                    catch { }
                    if (file != null)
                    {
                        stateData.Mesh.ResourceFile = file;
                        stateData.Mesh.Scale = oldParams.Scale;
                        // Position and rotation are set from clones of the captured vectors.
                        stateData.Mesh.Position = oldParams.Position.Clone();
                        stateData.Mesh.Rotation = oldParams.Rotation.Clone();
                        // remove animation from current state
                        if (stateData.Mesh.Animation != null)
                            stateData.Mesh.RemoveAnimation();
                        // if animation - set animation
                        if (oldParams.Animation)
                        {
                            // The animation is recreated after the current one is removed, then
                            // filled with the captured frame range, speed, loop and sync flags.
                            stateData.Mesh.SetAnimationMeshAnimation();
                            stateData.Mesh.Animation.StartFrame = oldParams.FrameBegin;
                            stateData.Mesh.Animation.EndFrame = oldParams.FrameEnd;
                            stateData.Mesh.Animation.Speed = oldParams.Speed;
                            stateData.Mesh.Animation.IsLoop = oldParams.Loop;
                            stateData.Mesh.Animation.IsSync = oldParams.Sync;
                        }
                        // set Property for state
                        stateBC.PGWObject.UpdateProperties(stateData, PGWSceneNodeTemplateRoot.PROPERTY_FILE, sendNotificationByItem);
                    }
                    else
                        return false;
                }
                // As in the 'Do' action, the snapshot and lock state are refreshed after all
                // states are restored.
                this._AllStates.RefreshProperties();
                this.SetEnableStatusForLayoutProperties();

                if (!sendNotificationByItem)
                    this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_FILE);

                return true;
            });
        }
        #endregion

        #region Layout
        /// <summary>
        /// The getter scales the stored positions by DisplayUnitConversionRate and the setter
        /// divides by it: with a rate of 100, a stored X of 0.5 shows as 50, and entering 75 stores
        /// 0.75.
        /// </summary>
        [Category("Layout (all)")]
        public MergedVector Position
        {
            get
            {
                if (this._AllStates.Position == null)
                    return null;
                return _AllStates.Position * GraphicResourceProvider.DisplayUnitConversionRate;
            }
            set
            {
                // The snapshot is taken before DoAction, so the Fallback restores the values as
                // they were before this edit.
                double rate = GraphicResourceProvider.DisplayUnitConversionRate;
                StateParams[] oldStatesParams = CreateCurrentStatesParams();
                MergedVector newPosition = (value / rate);

                this.History.DoAction(s =>
                {   // 'Do' action
                    if (value != null)
                    {
                        BCSceneNodeState[] states = this.BCObject.AllSingleStates;
                        // for all states
                        for (Int32 i = 0; i < states.Length; i++)
                        {
                            SceneNodeState stateData = states[i].Data;
                            if (!stateData.Mesh.ResourceFile.IsApplicationResource)
                            {
                                // Vectors[i] is matched to the i-th state, relying on
                                // RefreshProperties having built the list in the same order as
                                // AllSingleStates; states using an application resource keep their
                                // position.
                                stateData.Mesh.Position = newPosition.Vectors[i].Clone();
                            }
                        }
                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_POSITION);
                        return true;
                    }
                    return false;
                },
                s =>
                {   // 'Fallback' action
                    BCSceneNodeState[] states = this.BCObject.AllSingleStates;
                    // The Fallback restores only when the state count still matches the snapshot;
                    // otherwise it returns false and changes nothing.
                    if (states.Length == oldStatesParams.Length)
                    {
                        // for all states
                        for (Int32 i = 0; i < states.Length; i++)
                        {
                            SceneNodeState stateData = states[i].Data;
                            if (!stateData.Mesh.ResourceFile.IsApplicationResource)
                            {
                                stateData.Mesh.Position = oldStatesParams[i].Position.Clone();
                            }
                        }

                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_POSITION);
                        return true;
                    }
                    return false;
                });
            }
        }

        /// <summary>
        /// Unlike Position, rotation values are shown and stored without any unit conversion.
        /// </summary>
        [Category("Layout (all)")]
        public MergedVector Rotation
        {
            get
            {
                if (this._AllStates.Rotation == null)
                    return null;
                // Returned directly from the snapshot, so grid edits to X, Y or Z modify the
                // cached vectors until the setter applies them.
                return _AllStates.Rotation;
            }
            set
            {
                StateParams[] oldStatesParams = CreateCurrentStatesParams();
                this.History.DoAction(s =>
                {   // 'Do' action                                                
                    if (value != null)
                    {
                        BCSceneNodeState[] states = this.BCObject.AllSingleStates;
                        // for all states
                        for (Int32 i = 0; i < states.Length; i++)
                        {
                            SceneNodeState stateData = states[i].Data;
                            if (!stateData.Mesh.ResourceFile.IsApplicationResource)
                            {
                                // The same index pairing as in Position applies; states using an
                                // application resource keep their rotation.
                                stateData.Mesh.Rotation = value.Vectors[i].Clone();
                            }
                        }

                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_ROTATION);
                        return true;
                    }
                    return false;
                },
                s =>
                {   // 'Fallback' action
                    BCSceneNodeState[] states = this.BCObject.AllSingleStates;
                    // As with Position, a changed state count makes the Fallback return false
                    // without touching any state.
                    if (states.Length == oldStatesParams.Length)
                    {
                        // for all states
                        for (Int32 i = 0; i < states.Length; i++)
                        {
                            SceneNodeState stateData = states[i].Data;
                            if (!stateData.Mesh.ResourceFile.IsApplicationResource)
                            {
                                stateData.Mesh.Rotation = oldStatesParams[i].Rotation.Clone();
                            }
                        }
                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_ROTATION);
                        return true;
                    }
                    return false;
                });
            }
        }

        /// <summary>
        /// Shown as text so that a mixed value can be blank: the getter formats a shared scale with
        /// three decimals, for example 1.5 becomes "1.500", and returns null when states differ.
        /// </summary>
        [Category("Layout (all)")]
        public String Scale
        {
            get
            {                
                if (this._AllStates.Scale > 0)
                    return String.Format("{0:f3}", this._AllStates.Scale);
                return null;
            }
            set
            {
                double value2 = 0;
                bool bConverted = false;
                try
                {
                    value2 = Convert.ToDouble(value);
                    bConverted = true;
                }
                catch { }

                if (bConverted == false || value2 <= 0)
                    throw new Exception("Invalid value. A position real number is expected");

                StateParams[] oldStatesParams = CreateCurrentStatesParams();

                this.History.DoAction(s =>
                {   // 'Do' action
                    if (value != null)
                    {
                        // for all states
                        foreach (BCSceneNodeState stateBC in this.BCObject.AllSingleStates)
                        {
                            SceneNodeState stateData = stateBC.Data;
                            if (!stateData.Mesh.ResourceFile.IsApplicationResource)
                            {
                                // All states except those using an application resource receive
                                // the same scale.
                                stateData.Mesh.Scale = value2;
                            }
                        }

                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_SCALE);
                        return true;
                    }
                    return false;
                },
                s =>
                {   // 'Fallback' action
                    BCSceneNodeState[] states = this.BCObject.AllSingleStates;
                    if (states.Length == oldStatesParams.Length)
                    {                        
                        // for all states
                        for (Int32 i = 0; i < states.Length; i++)
                        {
                            SceneNodeState stateData = states[i].Data;
                            if (!stateData.Mesh.ResourceFile.IsApplicationResource)
                            {
                                // Each state gets back its own captured scale, so a mix of scales
                                // such as 1.0 and 2.0 is restored exactly.
                                stateData.Mesh.Scale = oldStatesParams[i].Scale;
                            }
                        }

                        this.OnPropertyChanged(PGWSceneNodeTemplateRoot.PROPERTY_SCALE);
                        return true;
                    }
                    return false;
                });
            }
        }
        #endregion

        #region Internal Classes
        /// <summary>
        /// Computes a merged view of all states of a template: a shared file and scale, or their
        /// empty markers, plus the full lists of positions and rotations.
        /// </summary>
        class AllStatesInfo
        {
            private SceneNodeTemplate _template;

            /// <summary>
            /// Once a mismatch is found a flag stays false for the rest of the loop, so a later
            /// matching state cannot bring back a merged value.
            /// </summary>
            bool _AllScaleFlag;
            bool _AllFileFlag;
                        
            public MergedVector Position { get; private set; }
            public MergedVector Rotation { get; private set; }
            public Double Scale { get; private set; }
            public ELDENIA.Arena3D.Design.ResourceFile File { get; private set; }
            public bool ContainsUnassignedState { get; private set; }

            public AllStatesInfo(SceneNodeTemplate template)
            {
                // A null template is rejected before any state is read.
                if (template == null) throw new NullReferenceException();

                _template = template;
                RefreshProperties();
            }

            public void RefreshProperties()
            {
                // All values are reset before the loop so a refresh never mixes old and new
                // results.
                _AllScaleFlag = _AllFileFlag = true;
                this.Position = new MergedVector();
                this.Rotation = new MergedVector();
                // A scale of -1.0 means there is no common scale; the Scale property getter
                // returns null for any value not above zero.
                this.Scale = -1.0;
                this.File = null;
                this.ContainsUnassignedState = false;

                for (Int32 i = 0; i < _template.States.Count; i++)
                {
                    SceneNodeState state = _template.States[i];
                    // A single state with an application resource mesh is enough to mark the
                    // template as containing an unassigned state.
                    if (state.Mesh.ResourceFile.IsApplicationResource)
                        this.ContainsUnassignedState = true;

                    // File
                    if (_AllFileFlag)
                    {
                        // The first state sets File, and later states are compared by resource ID:
                        // for IDs A, A and B, File ends up null with the flag cleared.
                        if (File == null)
                            File = state.Mesh.ResourceFile;
                        else 
                            if (File.ID != state.Mesh.ResourceFileID)
                            {
                                _AllFileFlag = false;
                                File = null;
                            }
                    }
                                        
                    // Scale
                    if (_AllScaleFlag)
                    {
                        // A negative Scale means nothing has been recorded yet; for scales 2, 2
                        // and 3 the result is -1.0.
                        if (this.Scale < 0)
                            this.Scale = state.Mesh.Scale;
                        else if (this.Scale != state.Mesh.Scale)
                        {
                            _AllScaleFlag = false;
                            this.Scale = -1.0;
                        } 
                    }

                    // Other parameteres
                    this.Position.Vectors.Add(state.Mesh.Position.Clone());
                    // Positions and rotations are not merged here; one cloned vector is kept per
                    // state, and MergedVector merges them when X, Y or Z is read.
                    this.Rotation.Vectors.Add(state.Mesh.Rotation.Clone());
                }
            }
        }
        #endregion

        #region Internal Classes

        /// <summary>
        /// Holds one vector per state and exposes X, Y and Z that read a shared component and write
        /// one value to every vector in the list.
        /// </summary>
        [TypeConverter(typeof(MergedVectorConverter))]
        public class MergedVector : ICloneable
        {
            private List<Vector> m_vectors;

            /// <summary>
            /// A null array gives an empty list, and an empty list is allowed.
            /// </summary>
            public MergedVector(params Vector[] vectors)
            {
                m_vectors = new List<Vector>();

                if (vectors != null)
                {
                    m_vectors.AddRange(vectors);
                }
            }
            
            [Browsable(false)]
            public List<Vector> Vectors { get { return m_vectors; } }

            [TypeConverter(typeof(CustomDoubleConverter))]
            [RefreshProperties(RefreshProperties.All)]
            [CustomFormat("0.###")]
            public object X
            {
                // The common X is read through the Equal extension over all vectors; any exception
                // from it is swallowed and reported as null, which the converter shows as "?".
                get
                {
                    object x = null;

                    try
                    {
                        x =
                        this.m_vectors.Equal<Vector, double>(item => item.X);
                    }
                    catch { }
                    return x;
                }
                set
                {
                    // Only a boxed double is applied, and it overwrites X in every vector; values
                    // of any other type are ignored.
                    if (value is double)
                    {
                        foreach (Vector item in m_vectors)
                        {
                            item.X = (double)value;
                        }
                    }
                }
            }

            [RefreshProperties(RefreshProperties.All)]
            [CustomFormat("0.###")]            
            [TypeConverter(typeof(CustomDoubleConverter))]
            public object Y
            {
                get
                {
                    object y = null;

                    try
                    {
                        // Same rule as X, applied to the Y components.
                        y =
                        this.m_vectors.Equal<Vector, double>(item => item.Y);
                    }
                    catch { }
                    return y;
                }
                set
                {
                    if (value is double)
                    {
                        foreach (Vector item in m_vectors)
                        {
                            // Writes one Y to all vectors, so per-state differences in Y are lost.
                            item.Y = (double)value;
                        }
                    }
                }
            }

            [RefreshProperties(RefreshProperties.All)]
            [CustomFormat("0.###")]
            [TypeConverter(typeof(CustomDoubleConverter))]
            public object Z
            {
                get
                {
                    object z = null;

                    try
                    {
                        // Same rule as X, applied to the Z components.
                        z =
                        this.m_vectors.Equal<Vector, double>(item => item.Z);
                    }
                    catch { }
                    return z;
                }
                set
                {
                    if (value is double)
                    {
                        foreach (Vector item in m_vectors)
                        {
                            // Writes one Z to all vectors, so per-state differences in Z are lost.
                            item.Z = (double)value;
                        }
                    }
                }
            }

            #region Conversion
            /// <summary>
            /// Builds a new list from each vector's Clone, so changing the result's list does not
            /// change this one's list.
            /// </summary>
            public MergedVector Clone()
            {
                var vector = new MergedVector(m_vectors.Select(item => item.Clone()).ToArray());
                return vector;
            }
            #endregion
            #region Operations
            /// <summary>
            /// The result starts as a clone and each component is replaced by the original
            /// component times the scalar: (1, 2, 3) * 2 gives (2, 4, 6).
            /// </summary>
            public static MergedVector operator *(MergedVector first, double other)
            {
                MergedVector result = first.Clone();

                for (Int32 i = 0; i < result.Vectors.Count; i++)
                {
                    var resultItem = result.Vectors[i];
                    var firstItem = first.Vectors[i];
                    resultItem.X = firstItem.X * other;
                    resultItem.Y = firstItem.Y * other;
                    resultItem.Z = firstItem.Z * other;
                }

                return result;
            }

            /// <summary>
            /// Same result as the other multiplication, with the scalar on the left.
            /// </summary>
            public static MergedVector operator *(double other, MergedVector first)
            {
                MergedVector result = first.Clone();

                for (Int32 i = 0; i < result.Vectors.Count; i++)
                {
                    var resultItem = result.Vectors[i];
                    var firstItem = first.Vectors[i];
                    resultItem.X = firstItem.X * other;
                    resultItem.Y = firstItem.Y * other;
                    resultItem.Z = firstItem.Z * other;
                }

                return result;
            }

            /// <summary>
            /// Divides each component by the scalar: (4, 6, 8) / 2 gives (2, 3, 4).
            /// </summary>
            public static MergedVector operator /(MergedVector first, double other)
            {
                MergedVector result = first.Clone();

                for (Int32 i = 0; i < result.Vectors.Count; i++)
                {
                    var resultItem = result.Vectors[i];
                    var firstItem = first.Vectors[i];
                    resultItem.X = firstItem.X / other;
                    resultItem.Y = firstItem.Y / other;
                    resultItem.Z = firstItem.Z / other;
                }

                return result;
            }

            /// <summary>
            /// With the scalar on the left, the components are still divided by the scalar, so 2 /
            /// (4, 6, 8) also gives (2, 3, 4).
            /// </summary>
            public static MergedVector operator /(double other, MergedVector first)
            {
                MergedVector result = first.Clone();

                for (Int32 i = 0; i < result.Vectors.Count; i++)
                {
                    var resultItem = result.Vectors[i];
                    var firstItem = first.Vectors[i];
                    resultItem.X = firstItem.X / other;
                    resultItem.Y = firstItem.Y / other;
                    resultItem.Z = firstItem.Z / other;
                }

                return result;
            }
            #endregion

            #region ICloneable Members
            /// <summary>
            /// The explicit interface version returns the typed clone.
            /// </summary>
            Object ICloneable.Clone()
            {
                return this.Clone();
            }
            #endregion
        }
        #endregion

        #region Internal Converters
        /// <summary>
        /// Lets the grid show a MergedVector as one text row with expandable X, Y and Z rows, and
        /// parses typed text back into a new MergedVector.
        /// </summary>
        public class MergedVectorConverter : TypeConverter
        {
            public override Boolean CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
            {
                // Strings are accepted in addition to whatever the base converter accepts.
                return sourceType == typeof(String) || base.CanConvertFrom(context, sourceType);
            }

            public override Boolean CanConvertTo(ITypeDescriptorContext context, Type destinationType)
            {
                // InstanceDescriptor is added so the value can be rebuilt through the Vector[]
                // constructor.
                return destinationType == typeof(InstanceDescriptor) || base.CanConvertTo(context, destinationType);
            }

            /// <summary>
            /// Splits the text on the culture's list separator, so in en-US "1, 2, 3" sets X, Y and
            /// Z; a part that fails to parse leaves that component unchanged, so "1,,3" only sets X
            /// and Z. Blank text gives null.
            /// </summary>
            public override Object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, Object value)
            {
                String strVal = value as String;
                if (strVal == null) return base.ConvertFrom(context, culture, value);

                strVal = strVal.Trim();
                if (strVal.Length == 0) return null;

                if (culture == null) culture = System.Globalization.CultureInfo.CurrentCulture;
                // Only the first character of the culture's list separator is used to split the
                // text.
                char sep = culture.TextInfo.ListSeparator[0];
                string[] sl = strVal.Split(sep);

                Object[] values = new object[sl.Length];
                TypeConverter cv = TypeDescriptor.GetConverter(typeof(Double));
                for (int i = 0; i < values.Length; i++)
                {
                    try
                    {
                        values[i] = (Double)cv.ConvertFromString(context, culture, sl[i]);
                    }
                    catch { }

                }
                // The new value starts from a clone of the current value read through context, and
                // setting X, Y or Z on it writes that component into every vector.
                MergedVector newVector = ((MergedVector)context.PropertyDescriptor.GetValue(context.Instance)).Clone();
                if (values.Length > 0 && values[0] is double)
                    newVector.X = (double)values[0];
                if (values.Length > 1 && values[1] is double)
                    newVector.Y = (double)values[1];
                if (values.Length > 2 && values[2] is double)
                    newVector.Z = (double)values[2];

                return newVector;
            }

            public override Object ConvertTo(ITypeDescriptorContext context,
                System.Globalization.CultureInfo culture,
                Object value, Type destinationType)
            {
                if (destinationType == null)
                {
                    throw new ArgumentNullException("destinationType");
                }
                if (value is MergedVector)
                {
                    MergedVector mergedValue = (MergedVector)value;

                    if (destinationType == typeof(String))
                    {
                        if (culture == null) culture = System.Globalization.CultureInfo.CurrentCulture;
                        String sep = culture.TextInfo.ListSeparator + " ";

                        // Each component is formatted with up to two decimals, or "?" when states
                        // differ: X 1.234, mixed Y and Z 0 give "1.23, ?, 0" in en-US.
                        return String.Format("{1:0.##}{0}{2:0.##}{0}{3:0.##}", sep, mergedValue.X != null ? mergedValue.X : "?",
                                mergedValue.Y != null ? mergedValue.Y : "?", mergedValue.Z != null ? mergedValue.Z : "?");
                    }

                    if (destinationType == typeof(InstanceDescriptor))
                    {
                        // Matches the params constructor, which takes a Vector array.
                        ConstructorInfo ctor = typeof (MergedVector).GetConstructor(new Type[] { typeof (Vector[]) });

                        if (ctor != null)
                        {
                          // The current vectors are passed as that constructor's single argument.
                          object[] args = new object[] { mergedValue.Vectors.ToArray() };
                          return new InstanceDescriptor(ctor, args);
                        }
                    }
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }

            /// <summary>
            /// Rebuilds the value from the grid's X, Y and Z sub-rows; only entries that are
            /// doubles are applied, so a missing key leaves that component as it was.
            /// </summary>
            public override Object CreateInstance(ITypeDescriptorContext context, System.Collections.IDictionary propertyValues)
            {
                if (context == null)
                {
                    throw new ArgumentNullException("context");
                }
                if (propertyValues == null)
                {
                    throw new ArgumentNullException("propertyValues");
                }

                // Like ConvertFrom, this starts from a clone of the value currently held by the
                // grid property.
                MergedVector newVector = ((MergedVector)context.PropertyDescriptor.GetValue(context.Instance)).Clone();
                if (propertyValues["X"] is double)
                    newVector.X = (double)propertyValues["X"];
                if (propertyValues["Y"] is double)
                    newVector.Y = (double)propertyValues["Y"];
                if (propertyValues["Z"] is double)
                    newVector.Z = (double)propertyValues["Z"];

                return newVector;
            }

            public override Boolean GetCreateInstanceSupported(ITypeDescriptorContext context)
            {
                return true;
            }

            /// <summary>
            /// Vectors is marked Browsable(false), so with the grid's attribute filter only X, Y
            /// and Z appear, sorted in that order.
            /// </summary>
            public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context,  Object value, Attribute[] attributes)
            {
                return TypeDescriptor.GetProperties(typeof(MergedVector), attributes)
                     .Sort(new[] { "X", "Y", "Z" });
            }

            public override Boolean GetPropertiesSupported(ITypeDescriptorContext context)
            {
                return true;
            }
        }
        #endregion
    }
}
