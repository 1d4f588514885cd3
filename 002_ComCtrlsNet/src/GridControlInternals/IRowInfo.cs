using System;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    #region Interface: IRowInfo
    #region IRowInfo

    public interface IRowInfo
    {
        string ID { get; set; }
        
        float Top { get; set; }
        float Bottom { get;}
        float Height { get; set; }
        bool Hidden { get; set; }

        ICell DefaultCell { get; set; }

        object Tag { get; set; }

        IRowInfo Clone();

        string ErrorDescription { get; set; }

        CellsCollection Cells { get; set; }

        void OnContextMenuPopup(GridPanel senderPanel,  Position mouseCellPos, ref ContextMenuEx contextMenu);

        void SetBestRowHeight();

        int Index { get; set; }
        bool Sortable { get; set; }
        bool Sizable { get; set; }
    }
    #endregion
    #endregion
}
