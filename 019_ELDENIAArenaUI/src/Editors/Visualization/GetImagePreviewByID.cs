using System;
using System.Drawing;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// Delegate used by the image preview list viewer to get a preview image without loading the 3d view.
    /// </summary>
    /// <param name="imageID">ID of the image.</param>
    /// <param name="imageSize">desired size</param>
    /// <param name="orientation">desired orientation.</param>
    /// <returns>The image preview info.</returns>
    public delegate ImagePreviewInfo GetImagePreviewByID(string imageID, PreviewImageSizeType imageSize, CameraViewType orientation, Color backColor, bool resetFrameToStartPosition);
}
