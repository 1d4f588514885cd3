using System;

namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// What a GetImagePreviewByID handler hands back for one image.
    /// </summary>
    public class ImagePreviewInfo
    {
    }
}
