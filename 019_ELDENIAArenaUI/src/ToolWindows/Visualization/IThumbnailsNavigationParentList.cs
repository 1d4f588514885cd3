namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// Defines an interface for the parent navigation list to respond
    /// to the thumbnails list - when an arrow is clicked.
    /// </summary>
    public interface IThumbnailsNavigationParentList
    {
        /// <summary>
        /// Handles an event where the new selection was made by the user
        /// using the thumbnail view.
        /// </summary>
        void UpdateParentList ( string selectedItem );
    }
}
