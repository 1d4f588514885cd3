/*
 * Extends ICell with tree state: a nesting level, expand and collapse operations, and a link to an
 * ancestor cell.
 */
namespace ComCtrlsNet.GridControlInternals
{
    #region Interface: ICellHierarchical

    #region ICellHierarchical

    public interface ICellHierarchical : ICell
    {
        int HierarchyLevel { get; set; }

        /// <summary>
        /// No setter here, so callers change expansion through Expand, Collapse or ExpandAll.
        /// </summary>
        bool Expanded { get; }

        #region ExpandAll & Expanded
        void ExpandAll();
        void Expand();
        void Collapse();
        bool HasSubitems { get; }
        #endregion

        bool IsNextSibling { get; }

        ICellHierarchical AncestorCell { get; set; }
    }

    #endregion

    #endregion
}
