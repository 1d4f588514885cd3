using System.Windows.Forms;
using System.Drawing;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    #region ICellEditor
    public interface ICellEditor
    {
        #region Identification members
        string EditorID { get; }

        #endregion
        #region Geometry
        Point LocationEditor { get; set; }
        Size SizeEditor { get; set; }
        #endregion
        #region Value
        object Value { get; set; }
        #endregion

        void Initialize(CellEditInitArgs e);
        void ShowEditor();
        void HideEditor();
        bool FocusEditor();

        Position CellPosition { get; set; }

        #region ProcessEvents

        void StopEditing(KeyEventArgs e); 
        
        #endregion
    }
    #endregion
}
