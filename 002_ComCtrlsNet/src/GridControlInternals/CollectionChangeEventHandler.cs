/*
 * Declares a handler signature taking a sender and CollectionChangeEventArgs.
 */
namespace ComCtrlsNet.GridControlInternals
{
    public delegate void CollectionChangeHandler(object sender, CollectionChangeEventArgs e);
}
