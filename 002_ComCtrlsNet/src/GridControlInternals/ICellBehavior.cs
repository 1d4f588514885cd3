using System;
using System.Windows.Forms;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    #region ICellBehavior
    public interface ICellBehavior
    {
        void OnMouseEnter(GridPanel senderControl, EventArgs e);
        void OnMouseLeave(GridPanel senderControl, EventArgs e);
        void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e);
        void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e);
        void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e);
        void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e);
        void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e);
        void OnDragOver(GridPanel senderControl, DragEventArgsCell e);
        void OnDragDrop(GridPanel senderControl, DragEventArgsCell e);
        void OnDragEnter(GridPanel senderControl, EventArgs e);
        void OnDragLeave(GridPanel senderControl, EventArgs e);

        void OnKeyDown(GridPanel senderControl, KeyEventArgs e);
        void OnKeyUp(GridPanel senderControl, KeyEventArgs e);
        void OnKeyPress(GridPanel senderControl, KeyPressEventArgs e);
        void OnValueModified();
        void OnStartEditing(GridPanel ownerControl, CellEditInitArgs e);
        void OnStopEditing(ICellEditor sender, CellEditStopArgs e);
        void OnSetCurrentCell(bool setCurrent, System.ComponentModel.CancelEventArgs e);
        void OnContextMenuPopup(GridPanel senderPanel,  Position mouseCellPos, ref ContextMenuEx contextMenu);
        object GetClipboardData(Type destinationType);

        ICellBehavior Clone(ICell newOwnerCell);

        bool VerifyNewValue(VerifyValueArgs e);
        void ReportProblem(string errCaption, string errMessage);
        void RefreshEditor();
    }
    #endregion
}
