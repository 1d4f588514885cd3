/*
 * Declares callback signatures for a change at an index and for clearing.
 */
namespace ComCtrlsNet.MenuCollections
{
    public delegate void CollectionChange(int index, object value);
    public delegate void CollectionClear();
}
