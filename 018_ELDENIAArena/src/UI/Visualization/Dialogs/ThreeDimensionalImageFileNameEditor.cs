using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    /// <summary>
    /// Picks a mesh file (the extensions GraphicResourceProvider supports), or a bitmap, which a 3D
    /// image also accepts; a cancelled dialog gives back the value it was started with.
    /// </summary>
    public class ThreeDimensionalImageFileNameEditor : FileNameEditor
    {
        protected override void InitializeDialog(OpenFileDialog openFileDialog)
        {
            base.InitializeDialog(openFileDialog);
            openFileDialog.Title = "Select 3D Image File";
            openFileDialog.Filter = ImageFileFilter.Create("3D files", GraphicResourceProvider.MESH_EXTENSIONS_SUPPORTED) + "|" +
                ImageFileFilter.Create("Image files", GraphicResourceProvider.BITMAP_EXTENSIONS_SUPPORTED);
        }
    }
}
