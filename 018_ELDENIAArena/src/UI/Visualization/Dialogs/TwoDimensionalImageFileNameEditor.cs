using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    /// <summary>
    /// Picks a bitmap file (the extensions GraphicResourceProvider supports); a cancelled dialog
    /// gives back the value it was started with.
    /// </summary>
    public class TwoDimensionalImageFileNameEditor : FileNameEditor
    {
        protected override void InitializeDialog(OpenFileDialog openFileDialog)
        {
            base.InitializeDialog(openFileDialog);
            openFileDialog.Title = "Select Image File";
            openFileDialog.Filter = ImageFileFilter.Create("Image files", GraphicResourceProvider.BITMAP_EXTENSIONS_SUPPORTED);
        }
    }
}
