/*
 * Mirrors a simulation transporter unit in the 3D scene by building its visual node and then
 * reacting to change notifications from the simulation object. AnimationObjectChanged stores the
 * notified unit and dispatches on the changed property to animate it along a distance connector or
 * network link, update its displayed state, or place it on a parking point. The constructor
 * resolves the owning transporter and scene, which every handler uses to look up stations,
 * distances and links by name. CreateVrlNode must run before any handler, since each one casts
 * m_vrlNode. Most handlers queue their changes on Batch.Instance and commit them with Run.
 */
using System;
using System.Linq;
using ELDENIA.ADK.UI;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.Arena.UI.CommonFacilities;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.UI.AppLogic;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.Logic
{
    public class BCTransporterUnit: BCSimulationObjectBase
    {
        /// <summary>
        /// Simulation-side unit from the latest notification; it is set in AnimationObjectChanged
        /// and read by every handler, so it is null until the first notification arrives.
        /// </summary>
        private SimanDataProvider.TransporterUnit m_smTransporterUnit;
        private Arena3D.Design.Transporter m_omTransporter;
        private Scene m_scene;

        public BCTransporterUnit(Arena3D.Design.TransporterUnit obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCTransporterUnit(DataMemberInfo data)
            : base(data)
        {
            // Assumes the unit's owner is a Transporter whose owner is a Scene; any other owner
            // throws InvalidCastException here.
            m_omTransporter = (Arena3D.Design.Transporter)Data.Owner;
            m_scene = (Scene)m_omTransporter.Owner;
        }

        /// <summary>
        /// Hides the base Data with a typed view of the same object.
        /// </summary>
        public new Arena3D.Design.TransporterUnit Data { get { return (Arena3D.Design.TransporterUnit)base.Data; } }

        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            base.CreateVrlNode(batch);

            // The node is named after the owning transporter, not after the unit.
            m_vrlNode = new TransporterUnitNode(batch, m_omTransporter.Name);
            TransporterUnitNode transporterUnitNode = (TransporterUnitNode)m_vrlNode;
            transporterUnitNode.Init(Data.ToArray(), false);
            transporterUnitNode.Create(batch, Data);
            // The initial appearance is the template state at PreviewStateIndex; an index outside
            // States throws.
            transporterUnitNode.SetState(batch,
                m_omTransporter.Template.States[m_omTransporter.PreviewStateIndex].Name);
        }

        public override void SwitchToEditMode(Batch batch)
        {
            // Re-applies the preview state so edit mode shows the design-time look rather than the
            // last simulated state.
            m_vrlNode.SwitchToEditMode(batch);
            ((TransporterUnitNode)m_vrlNode).SetState(batch,
                m_omTransporter.Template.States[m_omTransporter.PreviewStateIndex].Name);
        }

        protected override void AnimationObjectChanged(object sender, ObjectChangeEventArgs args)
        {
            TransporterUnitNode transporterUnitNode = (TransporterUnitNode)m_vrlNode;
            try
            {
                base.AnimationObjectChanged(sender, args);
                // Stored before dispatch because every handler reads the unit from this field
                // rather than taking it as a parameter.
                m_smTransporterUnit = (SimanDataProvider.TransporterUnit)args.Object;

                //Movement Between Elements
                if (args.ChangeType == ObjectChangeType.Property
                    && args.Property == 3
                    && m_smTransporterUnit.Path != null)
                {
                    // When property 3 changes but Path is null, none of the other branches match,
                    // so nothing happens.
                    TransferTransporter();
                }
                else if (args.ChangeType == ObjectChangeType.Property
                    && args.Property == 2)
                {
                    TransferGuidedTransporter();
                }

                //State changes
                else if (args.ChangeType == ObjectChangeType.Property
                    && args.Property == 512)
                {
                    ChangeState();
                }

                //Movement within elements
                else if (args.ChangeType == ObjectChangeType.Property
                    && args.Property == 257)
                {
                    ChangeContainer(m_smTransporterUnit.LastContainer);
                }
            }
            catch (Exception ex)
            {
                // Exceptions from the base handler or any dispatched method are reported here and
                // not passed back to the notifier.
                CReports.ReportError(ex);
            }
        }

        #region Transfer

        public void TransferTransporter()
        {

            Batch batch;
            TransporterUnitNode transporterUnitNode = (TransporterUnitNode)m_vrlNode;

            //Get connector
            string distanceName = m_smTransporterUnit.Parent.DistanceSet.Name;
            // The path's end station names are matched by name against the scene's stations.
            string stationNameStart = m_smTransporterUnit.Path.BeginStation.Name;
            string stationNameEnd = m_smTransporterUnit.Path.EndStation.Name;

            Arena3D.Design.Station sourceStation = m_scene.Stations.GetByArenaName<Arena3D.Design.Station>(stationNameStart);
            Arena3D.Design.Station destinationStation = m_scene.Stations.GetByArenaName<Arena3D.Design.Station>(stationNameEnd);

            bool reverseConnector = false;

            // If the scene has no distance set with this name, the unit is not animated.
            ELDENIA.Arena3D.Design.Distance distance = m_scene.Distances.GetByArenaName<ELDENIA.Arena3D.Design.Distance>(distanceName);
            if (distance == null)
                return;
            // The connector is looked up source-to-destination first, then the other way round;
            // reverseConnector is passed to ElementsToVectorsAbsolute to account for the swap.
            Connector connector = distance.GetConnector(sourceStation, destinationStation);
            if (connector == null)
            {
                connector = distance.GetConnector(destinationStation, sourceStation);
                reverseConnector = true;
            }

            // If neither direction has a connector, nothing is changed or run.
            if (connector != null)
            {

                Arena3D.Design.Entity entity = null;
                BCEntity bcEntity = null;
                if (m_smTransporterUnit.Animation != null)
                {
                    // The entity being carried is found through the simulation index of the unit's
                    // Animation.
                    entity = m_scene.Entities.GetBySimIndex(m_smTransporterUnit.Animation.Number);
                }

                if (entity != null)
                {
                    bcEntity = (BCEntity)m_sceneObjectManager.GetBClass(entity.ID);
                }

                batch = Batch.Instance;

                // The carried entity is hidden while the unit is at a station block and shown
                // otherwise.
                if (m_smTransporterUnit.Block == SimanBlockType.STATION_BLK_TYPE)
                {
                    if (bcEntity != null)
                        bcEntity.SetVisible(batch, false);
                }
                else
                {
                    if (bcEntity != null)
                        bcEntity.SetVisible(batch, true);
                }


                // The enum state's "g" name is used as the node state name, in the same way
                // CreateVrlNode uses template state names.
                transporterUnitNode.SetState(batch, m_smTransporterUnit.State.ToString("g"));

                #region Set Animation to new Container

                // Example: Duration 2 with SecondsPerFrame 0.5 gives (int)(2 * 0.5 * 100000) =
                // 100000 ticks; the cast truncates any fraction.
                transporterUnitNode.CreateLineTransferAnimation(batch,
                    (int)(m_smTransporterUnit.Duration
                            * ArenaServiceProvider.Instance.Engine.Properties.SecondsPerFrame
                            * 100000
                         ), //duration in ticks
                    ElementsToVectorsAbsolute(connector.Position, connector.ToArray(), reverseConnector),
                    false); //rotation
                #endregion

                // Commits the queued visibility, state and animation changes together.
                batch.Run();
            }
        }

        public void TransferGuidedTransporter()
        {
            TransporterUnitNode transporterUnitNode = (TransporterUnitNode)m_vrlNode;
            // A velocity of zero stops motion by removing the node's animators instead of creating
            // a new animation.
            if (m_smTransporterUnit.Velocity == 0)
            {
                transporterUnitNode.RemoveAnimators();
            }
            else
            {
                // An animation is only created when the unit's container is a NetLink with a scene
                // network link of the same name.
                NetLink netlink = m_smTransporterUnit.GetContainer<NetLink>();

                if (netlink != null)
                {
                    NetworkLink connector = m_scene.NetworkLinks.GetByArenaName<NetworkLink>(netlink.Name);
                    if (connector != null)
                    {
                        #region Set Animation to new Container
                        // The start point is given as a fraction along the link, for example
                        // LinkPosition 25 on a Length of 100 gives 0.25, and Direction -1 reverses
                        // the traversal.
                        transporterUnitNode.CreateLineTransferAnimation(
                             (int)(m_smTransporterUnit.Duration
                                     * ArenaServiceProvider.Instance.Engine.Properties.SecondsPerFrame
                                     * 100000
                                  ), //duration in ticks
                             ConnectorPart(connector.Position,
                                 (m_smTransporterUnit.LinkPosition/(double)netlink.Length),
                                 connector.ToArray(),
                                 m_smTransporterUnit.Direction == -1),//shift
                         false); //rotation
                        #endregion
                    }
                }
            }
        }


        #endregion

        #region Change State
        private void ChangeState()
        {
            TransporterUnitNode transporterUnitNode = (TransporterUnitNode)m_vrlNode;
            Batch batch = Batch.Instance;

            // Same state-name mapping as in TransferTransporter, but without changing visibility
            // or animation.
            transporterUnitNode.SetState(batch, m_smTransporterUnit.State.ToString("g"));
            batch.Run();
        }
        #endregion

        #region Change Container
        private void ChangeContainer(IAnimationContainer container)
        {
            TransporterUnitNode transporterUnitNode = (TransporterUnitNode)m_vrlNode;
            // Only holding areas whose parent is a station are placed; any other holding area is
            // ignored.
            if (container is SimanDataProvider.HoldingArea)
            {
                SimanDataProvider.HoldingArea holdingArea = (SimanDataProvider.HoldingArea)container;
                if (holdingArea.Parent is SimanDataProvider.Station)
                {
                    Arena3D.Design.Station scStation = null;
                    SimanDataProvider.Station station = null;
                    ELDENIA.Arena3D.Design.Point point = null;

                    station = (SimanDataProvider.Station)(holdingArea.Parent);
                    scStation = m_scene.Stations.GetByArenaName<Arena3D.Design.Station>(station.Name);

                    if (scStation == null || scStation.ParkingArea == null)
                        return;

                    if (scStation.ParkingArea.Points.Count < 1)
                        return;

                    // Example: an index of 2 uses Points[2] when there are three points, but
                    // returns without moving when there are only two.
                    int index = holdingArea.IndexOf(m_smTransporterUnit); // required because SIMAN only stores the station as container

                    if (index < 0 || scStation.ParkingArea.Points.Count <= index)
                        return;

                    point = scStation.ParkingArea.Points[index];

                    Batch batch = Batch.Instance;
                    // The absolute position is the sum of the point, parking area and station
                    // offsets.
                    m_vrlNode.SetPosition(batch, point.Position + scStation.ParkingArea.Position + scStation.Position);
                    m_vrlNode.SetRotation(batch, point.Rotation);
                    batch.Run();
                }
            }
            else if (container is NetLink)
            {
                NetLink netlink = (NetLink)container;
                NetworkLink connector = m_scene.NetworkLinks.GetByArenaName<NetworkLink>(netlink.Name);
                // PosRotOnConnector returns the position in element 0 and the rotation in element
                // 1.
                Vector[] transformation = PosRotOnConnector(
                    connector.Position,
                    (m_smTransporterUnit.LinkPosition / (double)netlink.Length),
                    connector.ToArray(),
                    m_smTransporterUnit.Direction == -1);//shift

                Batch batch = Batch.Instance;
                m_vrlNode.SetPosition(batch, transformation[0]);
                m_vrlNode.SetRotation(batch, transformation[1]);
                batch.Run();
            }
        }

        #endregion

    }
}
