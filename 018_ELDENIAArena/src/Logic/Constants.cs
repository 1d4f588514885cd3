/*
 * Enumerations for the arena logic layer: kinds of holding area and how their items are placed,
 * position change kinds, simulation binding state, two levels of scene folder, simulation object
 * kinds and connector kinds.
 */
namespace ELDENIA.Arena.Logic
{
    public enum HoldingAreaItemsPositionType
    {
        Point,
        Line
    }

    public enum HoldingAreaType
    {
        Queue,
        SeizeArea,
        ParkingArea,
        Storage,
        RidePoint
    }

    public enum PositionChangeType
    {
        SceneNode,
        FirstElement,
        LastElement
    }

    public enum SimulationObjectBindingType
    {
        /// <summary>
        /// Explicit values make None the zero default of an unset field.
        /// </summary>
        None = 0,
        Bound = 1,
        Unbound = 2
    }

    public enum VDCSceneFolderL1Type
    {
        AnimatedObjects,
        StaticObjects,
        Lights,
        TransferObjects,
        Views
    }

    public enum VDCSceneFolderL2Type
    {
        Entities,
        Globals,
        Resources,
        Path,
        Queues,
        Storages,
        Stations
    }

    public enum VDCSimulationObjectType
    {
        Entity,
        Resource,
        Transporter,
        Station,
        Intersection,
        Distance,
        Network,
        Route,
        Segment,
        Queue,
        Storage,
        Seize,
        ParkingArea,
        GlobalVariable
    }

    public enum ConnectorType
    {
        connector,
        route,
        segment,
        distance,
        network
    }
}
