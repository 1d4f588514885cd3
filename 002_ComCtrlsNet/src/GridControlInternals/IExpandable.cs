/*
 * Declares a minimal expand and collapse contract, with queries for expansion state and children.
 */
namespace ComCtrlsNet.GridControlInternals
{
    #region Interface: IExpandable
    #region IExpandable
    public interface IExpandable
    {
        void Expand();
        void Collapse();
        bool IsExpanded { get; }
        bool hasChildren { get; }
    }
    #endregion
    #endregion
}
