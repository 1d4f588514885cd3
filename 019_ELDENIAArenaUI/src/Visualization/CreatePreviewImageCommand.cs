using System.Drawing;
using EnumSMCameraPosition = ELDENIA.Arena3D.Design.EnumSMCameraPosition;
using ELDENIA.Arena.UI.Visualization.StreamConversions;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// This is the definition of the callback that an image cache can use
    /// to create an image for a certain mesh.
    /// </summary>
    public delegate Image CreatePreviewImageCommand(CStreamObject resStream, ELDENIA.Arena3D.Design.Vector position, ELDENIA.Arena3D.Design.Vector rotation, int width, int height, int animationFrame, double scale, EnumSMCameraPosition camera, Color backColor, bool showCross);
}
