/*
 * Enumerations for graphic resource kinds, camera view directions and preview image sizes, plus
 * the callback type for snapshot commands.
 */
namespace ELDENIA.Arena.UI.Services.Visualization
{
    public enum ApplicationGraphicResourceType : int
    {
        Undefined = 0,
        Entity,
        GlobalVariable,
        Resource,
        Transporter,
        Station,
        Intersection,
        MidPoint,
        Camera,
        Light,
        Static3D,
        Static2D,
        HoldingPoint,
        ConnectorArrow,
        FontCourier,
        /// <summary>
        /// Implicit members run from Entity = 1 to FontCourier = 14; the sky entries are pinned to
        /// 16 and 17.
        /// </summary>
        SkyNiceDay = 16,
        SkySunSet = 17
    }

    public enum CameraViewType : int
    {
        Front,
        Left,
        Right,
        Top,
        Back
    }

    public enum PreviewImageSizeType : int
    {
        Small = 0,
        Medium,
        Large,
        VeryLarge
    }

    public delegate void SnapshotCommandCallback(ELDENIA.Arena.UI.Services.Visualization.SnapshotCommandParameters cmdParams);
}
