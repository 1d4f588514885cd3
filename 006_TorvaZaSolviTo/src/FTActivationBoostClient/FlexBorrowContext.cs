/*
 * Whose borrow a FlexBorrowInfo describes; EnumerateBorrows maps the helper's context strings onto
 * it.
 */
namespace TorvaZa.SolviTo.FTActivationBoostClient
{
    public enum FlexBorrowContext
    {
        BORROWED_FEATURE_UNKNOWN,
        BORROWED_FEATURE_USER,
        BORROWED_FEATURE_SYSTEM,
        BORROWED_FEATURE_SHARED
    }
}
