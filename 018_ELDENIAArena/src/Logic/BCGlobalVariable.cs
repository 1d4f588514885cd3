/*
 * Wraps a GlobalVariable scene object as a business class: it builds and refreshes its visual node
 * and picks which template state the node shows. In edit mode the shown state comes from the
 * preview index; at run time it comes from a subscribed StatusExpression. GetState resolves a
 * value by parsing each template state name as a trigger value. AssignEventHandler and
 * UnassignEventHandler share the subscribed expression and the last shown state name. ActionAdd
 * and ActionRemove register do/undo pairs with the action history and report each insert or delete
 * to the state service.
 */
using System;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.DataStore.Engine;
using System.Collections.Generic;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.UI.ToolWindows.Visualization;

namespace ELDENIA.Arena.Logic {
    [BusinessClassAttribute("ELDENIA.Arena3D.Design.GlobalVariable")]
    public class BCGlobalVariable : BCSceneObjectBase {
        public new const string DATA_CLASS = "GlobalVariable";

        /// <summary>
        /// The subscribed expression, kept so UnassignEventHandler can detach the same handler it
        /// attached.
        /// </summary>
        private StatusExpression m_statusExpression;
        /// <summary>
        /// Name of the state last pushed to the node, so SetState is called only when the resolved
        /// name actually changes.
        /// </summary>
        private string m_statusExpressionLastState;

        public override void CreateVrlNode(Batch batch, int parentID = -32768) {
            base.CreateVrlNode(batch);
            m_vrlNode = new GlobalVariableNode(batch, Data.Name);
            GlobalVariableNode vrlNode = (GlobalVariableNode)m_vrlNode;
            vrlNode.Init(Data.ToArray(), false);
            vrlNode.Create(batch, Data);

            // Resets an out-of-range preview index, e.g. with 3 states an index of 5 exceeds 2 and
            // becomes 0, before it is used to index States.
            if (Data.PreviewStateIndex > Data.Template.States.Count - 1)
                Data.PreviewStateIndex = 0;

            vrlNode.SetState(batch, Data.Template.States[Data.PreviewStateIndex].Name);

            if (Data.IsLocked)
                m_vrlNode.SetLock(batch, Data.IsLocked);

            if (Selected)
                m_vrlNode.SetSelected(batch, true);
        }

        public override void RefreshApplicationObjectSize(Batch batch) {
            // A size change is applied by rebuilding the whole node rather than resizing it.
            Recreate(batch);
        }

        public override void SwitchToEditMode(Batch batch) {
            GlobalVariable obj = Data;
            m_vrlNode.SwitchToEditMode(batch);
            // Edit Mode
            ((GlobalVariableNode)this.m_vrlNode).SetState(batch, obj.Template.States[obj.PreviewStateIndex].Name);
        }

        public void AssignEventHandler(StatusExpression statExpr) {
            // Nothing is subscribed unless the node already exists, so CreateVrlNode must run
            // first.
            if (m_vrlNode != null && statExpr != null) {
                this.m_statusExpression = statExpr;
                statExpr.ValueChanged += StatusExpressionValueChanged;
                // With no matching state and no Default state, the node gets an empty name here,
                // whereas the change handler falls back to the value's text.
                string state = GetState(statExpr.Value) != null ? GetState(statExpr.Value).Name : "";
                ((GlobalVariableNode)m_vrlNode).SetState(state);
                this.m_statusExpressionLastState = state;
            }
        }

        public void UnassignEventHandler() {
            if (this.m_statusExpression != null) {
                this.m_statusExpression.ValueChanged -= StatusExpressionValueChanged;
                this.m_statusExpression = null;
                this.m_statusExpressionLastState = null;
            }
        }

        private void StatusExpressionValueChanged(object sender, ValueEventArgs e) {
            StatusExpression statExpr = (StatusExpression)sender;
            SceneNodeState state = GetState(statExpr.Value);
            // Falls back to the raw value's text, e.g. a value of 7 with no matching and no
            // Default state gives "7".
            string updatedState = state != null ? state.Name : statExpr.Value.ToString();
            if (updatedState != this.m_statusExpressionLastState) {
                ((GlobalVariableNode)m_vrlNode).SetState(updatedState);
                this.m_statusExpressionLastState = updatedState;
            }
        }

        public override void OnPropertyChanged(string propertyName) {
            // Property changes are ignored until the node exists or while updates are suppressed.
            if (m_vrlNode == null || IgnoreVrlUpdate) return;
            switch (propertyName) {
                case "PreviewState":
                    var obj = Data;
                    ((GlobalVariableNode)m_vrlNode).SetState(obj.Template.States[obj.PreviewStateIndex].Name);
                    break;
                case "StyleClass":
				// Style and size changes both rebuild the node.
				case "Size":
                    Recreate();
                    break;
                default:
                    base.OnPropertyChanged(propertyName);
                    break;
            }
        }

        public BCGlobalVariable(GlobalVariable obj) : this(new DataMemberInfo(obj)) { }

        public BCGlobalVariable(DataMemberInfo data)
            : base(data) {
        }

        public new GlobalVariable Data {
            get { return (GlobalVariable)base.Data; }
        }

        public override BCExplorerBase[] GetChildren() {
            // The only child shown in the explorer is a link to this object's template.
            VDCSceneNodeTemplateLink vdcSceneNodeTemplateLink = new VDCSceneNodeTemplateLink(Data.Template, Data);
            return new BCExplorerBase[1] {
                    new BCSceneNodeTemplateLink(vdcSceneNodeTemplateLink)
                };
        }

        public override int SortingPriority {
            get { return 5; }
        }

        public override string IconKey {
            get { return "globalvariable"; }
        }

        public override IMember ParentData {
            get {
                // The parent is the Globals folder of the owning scene, built as a new object on
                // each read.
                VDCSceneFolderL2 vdcSceneFolderL2 = new VDCSceneFolderL2((Scene)Data.Owner, VDCSceneFolderL2Type.Globals);
                return vdcSceneFolderL2;
            }
        }

        public SceneNodeState GetState(string value) {
            return GetState((object)value);
        }

        public SceneNodeState GetState(double value) {
            return GetState((object)value);
        }

        /// <summary>
        /// Checks states in template order and returns the first Range or Fixed match; a Default
        /// state is returned only if nothing else matches. Range bounds are inclusive, so with Min
        /// 0 and Max 10 both 0.0 and 10.0 match. Strings never match Range states.
        /// </summary>
        private SceneNodeState GetState(object value) {
            SceneNodeState defaultState = null;
            foreach (SceneNodeState state in Data.Template.States) {
                TriggerValue triggerValue = new TriggerValue(state.Name);
                switch (triggerValue.Type) {
                    case TriggerValueType.Range:
                        if (value is double && (double)value >= triggerValue.Min && (double)value <= triggerValue.Max)
                            return state;
                        break;
                    case TriggerValueType.Fixed:
                        // The string comparison is case-sensitive and culture-sensitive.
                        if (value is string && String.Compare((string)value, triggerValue.Value) == 0)
                            return state;
                        // A numeric value can also match a Fixed state whose text parses as a
                        // number, e.g. 3.0 matches a parsed 3.
                        if (value is double && Double.TryParse(triggerValue.Value, out double d)) {
                            if ((double)value == d)
                                return state;
                        }
                        break;
                    case TriggerValueType.Default:
                        // If several Default states exist, the last one seen wins.
                        defaultState = state;
                        break;
                }
            }
            return defaultState;
        }

        public static string ActionAdd(IActionHistoryContext historyContext, BCSceneRoot bcScene, string name,
            Vector position, Vector rotation, double scale) {
            var scene = bcScene.Data;
            var omLibrary = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;

            // The name is made unique within the scene before the action runs, so redo reuses the
            // same name.
            string newName = PGWGlobalVariable.GetUniqueName(scene, name, 1);
            string newObjectID = null;

            // The index is the count before adding, so the path points at the slot the new
            // variable is expected to take at the end of the list.
            int index = scene.GlobalVariables.Count;
            var path = PGWGlobalVariable.GetRootPath(index);

            // newObjectID is assigned inside the do delegate, so the returned ID is non-null only
            // if DoAction has run that delegate before returning.
            historyContext.History.DoAction(
				state => {
                    var newObject = scene.GlobalVariables.Add(BCSceneNodeTemplate.GetDefaultTemplate(
                        scene, VDCSimulationObjectType.GlobalVariable));
					newObject.Name = newName;
					newObject.Position = position.Clone();
					newObject.Rotation = rotation.Clone();
					newObject.Scale = scale;
					
					BCSceneObjectBase element = bcScene.AddToSceneObjectManager(newObject, true);
					DataAccess_ObjectModified state2 = new DataAccess_ObjectModified(element, ModificationType.Insert);
					CStateServiceProvider.Instance.SetState(state2);

					newObjectID = newObject.ID;

					return true;
				},
				state => {
					// Undo finds the object by its path rather than by reference, because a redo
					// creates a new instance. Any exception makes the undo report failure.
					try {
                        // find
						var ctx = (PGWGlobalVariable)historyContext.GetContextByRootPath(path);
                        if (ctx != null) {
                            var obj = ctx.Data;
                            // A fresh business class wraps the data only to mark it Deleted and
                            // carry the delete notification.
                            var bcObj = new BCGlobalVariable(obj);
                            obj.Remove();
                            bcObj.Status = BusinessClassStatus.Deleted;
							bcScene.RemoveFromSceneObjectManager(bcObj.ID);
							DataAccess_ObjectModified state2 = new DataAccess_ObjectModified(bcObj, ModificationType.Delete);
							CStateServiceProvider.Instance.SetState(state2);

                            return true;
                        }
                    } catch { }

                    return false;
				});

			return newObjectID;
        }

        public override bool ActionRemove() {
            // Only objects backed by real data can be removed; otherwise nothing is recorded in
            // the history.
            if (Status != BusinessClassStatus.RealData) 
                 return false;

			var obj = this.Data;
			var scene = (Scene)obj.Owner;
            var omLibrary = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;
            string name = obj.Name;
			// Every property needed to rebuild the object is captured before deletion; vectors are
			// cloned so later edits cannot change the snapshot.
			var position = obj.Position.Clone();
			var rotation = obj.Rotation.Clone();
			var scale = obj.Scale;
			var locked = obj.IsLocked;
			var expression = obj.Expression;
			var templateID = obj.TemplateID;

			var path = PGWObject.GetRootPath();

			bool bResult = History.DoAction(
				state => {// action (delete)
					try {
						// The delete step looks the object up by path, so a redo after undo
						// deletes the recreated instance.
						var ctx = (PGWGlobalVariable)GetContextByRootPath(path);
						if (ctx != null) {
							var obj2 = ctx.Data;

							// The object leaves the scene object manager before its data is
							// removed from the scene.
							RemoveFromSceneObjectManager(obj2);
							var bcScene = new BCGlobalVariable(obj2);
							obj2.Remove();
							bcScene.Status = BusinessClassStatus.Deleted;
							DataAccess_ObjectModified state2 = new DataAccess_ObjectModified(bcScene, ModificationType.Delete);
							CStateServiceProvider.Instance.SetState(state2);

							return true;
						}
					} catch {
					}
					return false;
				},
				state => {// undo (add)
					// Undo recreates the variable from the saved template ID, so it is a new
					// object that receives the saved property values.
					var newObject = scene.GlobalVariables.Add(omLibrary.Templates[
						templateID]);

					newObject.Name = name;

					// Moves the recreated item back to its original index so the saved path again
					// points at it for a later redo; the bound check uses the count after the add.
					int i = PGWEditorBase.ParseCollectionIndexFromPath(path);
					if (i > -1 && i < scene.GlobalVariables.Count) {
						scene.GlobalVariables.Move(i, newObject);
					}

					newObject.Position = position.Clone();
					newObject.Rotation = rotation.Clone();
					newObject.Scale = scale;
					newObject.IsLocked = locked;
					newObject.Expression = expression;
					// The manager registration and insert notification mirror the delete step, so
					// the explorer and visuals pick the object up again.
					AddToSceneObjectManager(newObject, true);
					BCGlobalVariable bcObj = new BCGlobalVariable(newObject);

					DataAccess_ObjectModified state2 = new DataAccess_ObjectModified(bcObj, ModificationType.Insert);
					CStateServiceProvider.Instance.SetState(state2);

					return true;
				});

			return bResult;
		}

	}
}
