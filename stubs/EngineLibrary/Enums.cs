// Stand-in for the 3D engine control library: the enums its commands, events and modes use.
namespace EngineLibrary
{
    /// <summary>Interaction mode of the engine control.</summary>
    public enum IrrlichtMode
    {
        // The edit mode, which the code names both IrrlichtModeEdit (the View menu's Edit Mode) and Edg.
        IrrlichtModeEdit,
        Edgt,
        Maya,
        Hybrid,
        IrrlichtModeCamera,
        Edg = IrrlichtModeEdit,
    }

    /// <summary>Kind of camera a view uses.</summary>
    public enum CAMERA_TYPE
    {
        CAMERA_TYPE_FIRSTPERSON,
        CAMERA_TYPE_MAYA,
        CAMERA_TYPE_ORTHO,
        FREE_PERSPECTIVE_CAMERA,
        FREE_ORTHO_CAMERA,
        PERSPECTIVE_CAMERA,
        PERSPECTIVE,
        PARALLEL,
        Perspective,
        Ortho,
        PanningMode,
    }

    /// <summary>Kind of a graphic object (a part of a scene node).</summary>
    public enum EDT_GO_TYPE
    {
        EDT_GO_MESH,
        EDT_GO_BITMAP,
        EDT_GO_LINE,
        EDT_GO_TYPE_POLYGON,
        EDT_GO_TYPE_LABEL,
        EDT_GO_TYPE_POINT,
        EDT_GO_TYPE_ROUTE,
        EDT_GO_TYPE_2D,
        EDT_GO_TYPE_3D,
        EDT_ELEMENT,
        NODE,
        eGraphicObject,
        ePlane,
        ednEDITGIZMO_SIZE,
        edtLINE,
        edtPOINT,
        edtPOLYGON,
        EDT_GO_TYPE_MESH = EDT_GO_MESH,
        EDT_GO_TYPE_IMAGE = EDT_GO_BITMAP,
        EDT_GO_TYPE_LINE = EDT_GO_LINE,
    }

    /// <summary>Kind of a light.</summary>
    public enum EnumLightType
    {
        enumLT_Point = 0,
        LT_POINT = 0,
        LT_SPOT,
        LT_DIRECTIONAL,
    }

    /// <summary>Editing actions allowed on nodes and items.</summary>
    public enum EActionType
    {
        ACTION_IGNORE,
        EAT_MOVE,
        ACTION_ROTATE,
        ActionScale,
        atDragging,
        atTooltip,
        eActionTypeLasso,
        eActionTypeNewAction,
        EDT_OBJECT_SELECTED,
        MESH_NODE_ACTION_MOVED,
        Load,
        Actions,
        ActionRotate = ACTION_ROTATE,
    }

    /// <summary>What changed on the graphic objects of a node (FireGOChanged, FireNodeItemsChanged).</summary>
    public enum Action
    {
        EDT_ACTION_POSITION_CHANGED,
        EDT_ACTION_ROTATION_CHANGED,
        EDT_ACTION_SIZE_CHANGED,
    }

    /// <summary>Kind of a command result.</summary>
    public enum CommandResultType
    {
        None,
        Int,
        Vector,
        TwoVectors,
        BoolAndVector,
        BitmapData,
    }
}
