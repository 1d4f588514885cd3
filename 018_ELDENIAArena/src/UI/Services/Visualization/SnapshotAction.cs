using System;

namespace ELDENIA.Arena.UI.Services.Visualization
{
    /// <summary>
    /// What the snapshot thread is asked to do, or which results a preview needs. The values of the
    /// multiaction steps are those of MultiactionParams.Masks, since a set of them is handed to the
    /// snapshot maker as its mask; the others are the thread's single commands and mesh options.
    /// Two members carry two spellings each (FrameCount/FramesCount, Dependencies/Dependecies), and
    /// DefaultUnits asks for the mesh unit like UnitType.
    /// </summary>
    [Flags]
    public enum SnapshotAction
    {
        None = 0,
        Thumbnail = 0x1,
        FrameCount = 0x2,
        FramesCount = FrameCount,
        Dependencies = 0x4,
        Dependecies = Dependencies,
        Size = 0x8,
        PolygonCount = 0x10,
        Scale = 0x20,
        Snapshot = 0x40,
        GetBoundingBoxEdges = 0x80,
        Multiaction = 0x100,
        WriteMesh = 0x200,
        DisableTextures = 0x400,
        UnitType = 0x1000,
        DefaultUnits = UnitType
    }
}
