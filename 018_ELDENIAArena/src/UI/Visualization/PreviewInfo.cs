using System;
using System.Collections.Generic;
using System.Drawing;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// What GraphicResourceProvider.GetPreviewInfo finds out about a graphic file or library
    /// resource: its kind, thumbnail, size, frame and polygon counts, units and the files it needs.
    /// </summary>
    public class PreviewInfo
    {
        public string FileName;
        public ResourceType ResourceType;
        public Image Thumbnail;
        public Vector Size;
        public int NumberOfFrames;
        public int PolygonCount;
        public UnitType Units;
        public List<string> Dependencies = new List<string>();
    }
}
