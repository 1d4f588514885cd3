using System;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    #region Interface: IColumnInfo
    #region IColumnInfo

    public interface IColumnInfo
    {
        string ID { get; set; }

        float Left { get; set; }
        float Right { get;}
        float Width { get; set; }
        bool Hidden { get; set; }

        ICell DefaultCell { get; set; }

        object Tag { get; set; }

        IColumnInfo Clone();

        string ErrorDescription { get; set; }

        CellsCollection Cells { get; set; }
        void OnContextMenuPopup(GridPanel senderPanel,  Position mouseCellPos, ref ContextMenuEx contextMenu);

        void SetBestColumnWidth();

        int Index { get; set; }
        SortingFlags SortingFlags { get; set; }
        int SortingPriority { get; set; }
        bool Sortable { get; set; }

        bool Sizable { get; set; }
    }
    #endregion
        #endregion
}
