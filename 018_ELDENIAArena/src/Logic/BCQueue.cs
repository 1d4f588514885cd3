/*
 * Shows a simulation queue in the 3D scene and supports undoable adding and removing of queues in
 * the scene model. Entities waiting in the queue are laid out either on a list of fixed points or
 * along a line. When the queue has a maximum arrival time, entities are animated sliding along the
 * line into their slot. The field m_lastFreePosition is shared by AddEntity, UpdateQueue and
 * ChangePositionInLineQueueArrival and measures how much of the line is already filled, so it must
 * be reset before the queue is laid out again. The add and remove actions run through the action
 * history with paired do and undo delegates.
 */
using System;
using System.Collections.Generic;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.Trace;

namespace ELDENIA.Arena.Logic
{
    [BusinessClass("ELDENIA.Arena3D.Design.Queue")]
    public class BCQueue : BCHoldingArea
    {
        public const string DATA_CLASS = "Queue";

        

        /// <summary>
        /// Keeps the batch's engine control for later rendering calls and then builds the
        /// holding-area node. The parentID argument is not used.
        /// </summary>
        public override void CreateVrlNode(ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Batch batch, int parentID = -32768)
        {
            m_engineControl = batch.EngineControl;
            CreateHoldingArea(batch);
        }

        public HoldingArea DataHoldingArea
        {
            get
            {
                return Data;
            }
        }
     
        /// <summary>
        /// Used only for line queues with an arrival time. It returns true when the entity still
        /// fits on the line: the line length must exceed the filled length plus the entity's width
        /// in the queue image state. In that case the end point of the entity's current animation
        /// is moved to the new slot. Otherwise the entity is hidden and false tells UpdateQueue to
        /// stop placing the entities behind it.
        /// </summary>
        protected bool ChangePositionInLineQueueArrival(BCEntity ccEntity)
        {
            if (!(DataHoldingArea.Line != null))
            {
                return false;
            }
            double holdingQueueLenght = HoldingLineLenght();
            if (holdingQueueLenght > m_lastFreePosition + ccEntity.GetBBox("Image¦Queue").Width)
            {
                Vector newPosition = GetNewPosInLineQueue(ccEntity);
                ccEntity.ReplanLastAnimationPoint(Data.Position + newPosition);
                return true;
            }
            else
            {
                ccEntity.Hide(ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Batch.Instance);
    
                return false;
            }
            
        }

        /// <summary>
        /// Places one newly arrived entity and then runs the singleton batch so that the queued
        /// visual commands take effect. Queues with no line, or with a maximum arrival time of
        /// zero, are fully laid out again through UpdateQueue.
        /// </summary>
        public void AddEntity(BCEntity ccEntity, int holdingIndex, ELDENIA.Arena.SimanDataProvider.Queue smQueue)
        {
        
            ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Batch batch = ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Batch.Instance;
            if (Data.Line != null)
            {
                // An arrival at the head of the queue means the line is empty, so the filled
                // length starts again from zero.
                if (holdingIndex == 0)
                {
                    m_lastFreePosition = 0;
                }
                if (Data.MaxArrivalTime != 0)
                {
                    ccEntity.SetState(batch, "Image¦Transfer");
                    double holdingQueueLenght = HoldingLineLenght();
                    // Gives the part of the line still free. For example, a line of length 100
                    // with 25 already filled gives 0.75, so the transfer takes 75% of the maximum
                    // arrival time. The time is converted between the maximum arrival time's units
                    // and the engine's base time units.
                    double normalizedTime = (holdingQueueLenght - m_lastFreePosition) / holdingQueueLenght;
                    double relativeTimeFromAnimation = SceneWindow.GetTimeUnitConversionRate(ArenaServiceProvider.Instance.Engine.Properties.BaseTimeUnits, Data.MaxArrivalTimeUnits);
                    double maxArrivalTimeInPath = normalizedTime * Data.MaxArrivalTime * relativeTimeFromAnimation;
                    // The path runs from the start of the line, in scene coordinates, to the
                    // entity's free slot on the line.
                    Vector[] linePoints = new Vector[] { Data.Position + Data.Line.Position, Data.Position + GetNewPosInLineQueue(ccEntity) };

                    if (holdingQueueLenght > m_lastFreePosition)
                    {
                        ccEntity.CreateLineTransferAnimation(batch, maxArrivalTimeInPath, linePoints, "Image¦Queue");
                    }
                    else
                    {
                        // When the line is full the entity skips the transfer animation. It takes
                        // the queue image and is readied to be shown again, facing along the
                        // line's horizontal angle.
                        ccEntity.SetState(batch, "Image¦Queue");
                        ccEntity.PrepareForUnhide(batch, Data.Line.Position.HorizontalAngle2);
                    }
                }
                else
                {
                    ccEntity.SetState(batch, "Image¦Queue");
                    UpdateQueue(batch, smQueue);
                }       
            }
            else
            {
                ccEntity.SetState(batch, "Image¦Queue");
                UpdateQueue(batch, smQueue);
            }
            batch.Run();        
        }

        /// <summary>
        /// Lays out every entity of the simulation queue again, in queue order, starting from an
        /// empty line. Each simulation entry is mapped by its simulation number to a scene entity
        /// and then to that entity's business class. Entries that cannot be resolved are skipped
        /// without using a slot.
        /// </summary>
        public void UpdateQueue(ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Batch batch, ELDENIA.Arena.SimanDataProvider.Queue smQueue)
        {
            m_lastFreePosition = 0;                       
            {
                for (int i = 0; i < smQueue.Count; i++)
                {
                    if (smQueue[i] != null)
                    {
                        Entity entity = GetEntityBySimIndex(smQueue[i].Number);
                        if (entity != null)
                        {
                            BCEntity bce = ((BCEntity)m_sceneObjectManager.GetBClass(entity.ID));
                            if (bce != null)
                            {
                                if (Data.Line == null)
                                {
                                    // A point-based queue has one slot per defined point. Once the
                                    // index passes the last point, the remaining entities are not
                                    // repositioned.
                                    if (i >= Data.Points.Count)
                                    {
                                        break;
                                    }
                                    bce.SetPositionInHoldingArea(batch, Data.Position + Data.Points[i].Position, Data.Points[i].Rotation, Vector.Empty, Vector.Empty);
                                }
                                else
                                {
                                    if(Data.Line != null && Data.MaxArrivalTime != 0)
                                    {
                                        // Returning here leaves the rest of the queue where it was
                                        // once the line has no room left.
                                        if(!ChangePositionInLineQueueArrival(bce)) return;
                                    }
                                    else if(!ChangePositionInLineQueue(batch, i, bce, Vector.Empty, Vector.Empty)) return;
                                    
                                 }
                            }
                         }
                    }
                }               
           }           
        }

        public BCQueue(Queue obj)
            : this(new DataMemberInfo(obj))
        {
        }
        
        public BCQueue(ELDENIA.ADK.UI.DataMemberInfo data)
            : base(data)
        {
        }
  
        public new Queue Data
        {
            get
            {
                return (Queue)base.Data;
            }
        }

        /// <summary>
        /// Adds a new queue to the scene as an undoable action and returns its ID. The history path
        /// is built from the current count, which is the index the new queue takes at the end of
        /// the collection. The undo delegate finds the queue again by that path. newObjectID is
        /// captured by the do delegate, so it stays null unless that delegate has run when DoAction
        /// returns.
        /// </summary>
        public static string ActionAdd(IActionHistoryContext historyContext, BCSceneRoot bcScene, string name, bool enforceUniqueValue,
            Vector position, Vector rotation, double scale)
        {
            Scene scene = bcScene.Data;
            string newName = enforceUniqueValue ?
                PGWQueue.GetUniqueName(scene, name, 1)
                : name;
            string newObjectID = null;
            int oldCount = scene.Queues.Count;
            ActionHistoryPath path = PGWQueue.GetRootPath(oldCount);

            historyContext.History.DoAction(delegate(ActionState s)
            {
                Queue obj = scene.Queues.Add();
                obj.Name = newName;
                obj.Position = position.Clone();
                obj.Rotation = rotation.Clone();
                obj.Scale = scale;
                // Gives the new queue a line point whose X is -50 scaled by the application mesh
                // scale. This makes it a line queue from the start.
                obj.SetLinePoint(-1).Position.X = -50 * GraphicResourceProvider.ApplicationMeshesScale;
                BCSceneObjectBase addedBC = bcScene.AddToSceneObjectManager(obj, true);
                CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(addedBC, ModificationType.Insert));
                newObjectID = obj.ID;
                return true;
            }, delegate(ActionState s)
            {
                // Undo resolves the queue through its property-grid wrapper and removes both the
                // data and its scene-manager entry. It then announces the deletion and
                // synchronizes the explorer node of the parent. Any exception makes the undo
                // report false.
                try
                {
                    PGWQueue pgw = (PGWQueue)historyContext.GetContextByRootPath(path);
                    if (pgw != null)
                    {
                        Queue obj = pgw.Data;
                        BCQueue temporaryClass = new BCQueue(obj); // uncouple BusinessClass from manager
                        obj.Remove();
                        temporaryClass.Status = BusinessClassStatus.Removed;
                        bcScene.RemoveFromSceneObjectManager(temporaryClass.ID);
                       
                        CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(temporaryClass, ModificationType.Delete));
                        
                        BCExplorerBase bcExp = CDataAccessServiceProvider.Instance.CreateBusinessClass(temporaryClass.ParentData) as BCExplorerBase;
                        if (bcExp != null)
                            CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(bcExp, ModificationType.Synchronize));
                                        
                        return true;
                    }
                }
                catch
                {
                }
                return false;
            });
            return newObjectID;
        }

        /// <summary>
        /// Only a queue in Normal status can be removed. Before removal it records everything that
        /// undo needs to rebuild the queue: name, cloned position and rotation, scale, lock state,
        /// maximum arrival time and color. A point-based queue keeps a snapshot of its points,
        /// while a line queue keeps only the line's position and rotation.
        /// </summary>
        public override bool ActionRemove()
        {
            if (Status != BusinessClassStatus.Normal)
                return false;



            Queue obj = Data;
            Scene scene = (Scene)obj.Owner;
            string oldName = obj.Name;
            Vector oldPosition = obj.Position.Clone();
            Vector oldRotation = obj.Rotation.Clone();
            double oldScale = obj.Scale;
            bool oldLocked = obj.IsLocked;
            double oldMaxArrivalTime = obj.MaxArrivalTime;
            int oldColor = obj.Color;
            object oldPoints = null;
            Vector oldLinePosition = null;
            Vector oldLineRotation = null;
            if (Data.Line == null)
            {
                oldPoints = ((PGWQueue)PGWObject).Snapshot;
            }
            else
            {
                oldLinePosition = Data.Line.Position.Clone();
                oldLineRotation = Data.Line.Rotation.Clone();
            }
            ActionHistoryPath path = PGWObject.GetRootPath();

            // Do removes the queue from the scene object manager first, then deletes the data and
            // broadcasts the deletion and the explorer resync. It returns false if the wrapper
            // cannot be found or anything throws.
            bool result = History.DoAction(delegate(ActionState s)
            {
                try
                {
                    PGWQueue pgw = (PGWQueue)GetContextByRootPath(path);
                    if (pgw != null)
                    {
                        Queue temp = pgw.Data;
                        RemoveFromSceneObjectManager(temp);
                        
                        BCQueue temporaryClass = new BCQueue(temp); // uncouple BusinessClass from manager
                        temp.Remove();
                        temporaryClass.Status = BusinessClassStatus.Removed;
                        CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(temporaryClass, ModificationType.Delete));

                        BCExplorerBase bcExp = CDataAccessServiceProvider.Instance.CreateBusinessClass(temporaryClass.ParentData) as BCExplorerBase;
                        if (bcExp != null)
                            CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(bcExp, ModificationType.Synchronize));
                        
                        return true;
                    }
                }
                catch
                {
                }
                return false;
            }, delegate(ActionState s)
            {
                Queue newObj = scene.Queues.Add();
                int index = PGWEditorBase.ParseCollectionIndexFromPath(path);
                // Moves the recreated queue back to its old collection index, parsed from the
                // history path, so that path-based lookups find it again. An index out of range
                // leaves it at the end.
                if (index > -1 && index < scene.Queues.Count)
                {
                    scene.Queues.Move(index, newObj);
                }
                newObj.Name = oldName;
                newObj.Position = oldPosition.Clone();
                newObj.Rotation = oldRotation.Clone();
                newObj.Scale = oldScale;
                newObj.IsLocked = oldLocked;
                newObj.MaxArrivalTime = oldMaxArrivalTime;
                newObj.Color = oldColor;
                BCSceneObjectBase bcQueue = AddToSceneObjectManager(newObj, false);
                // Points are restored through the property-grid wrapper of a fresh business class
                // over the new data. A line queue instead gets line point 0 rebuilt from the saved
                // line transform.
                if (oldPoints != null)
                {
                    ((PGWQueue)new BCQueue(newObj).PGWObject).Snapshot = oldPoints;
                }
                else
                {
                    Point tempPoint = newObj.SetLinePoint(0);
                    tempPoint.Position = oldLinePosition.Clone();
                    tempPoint.Rotation = oldLineRotation.Clone();
                }
                AddToScene(bcQueue);
                CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(bcQueue, ModificationType.Insert));
               
                return true;
            });
           
            return result;
        }        
    }
}
