namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// An enum that specifies the direction
    /// the list is moved: left or right.
    /// </summary>
    public enum PNC_NavivationDirection : int
    {
        /// <summary>
        /// The list is moved in the right.
        /// </summary>
        Left = 0,
        /// <summary>
        /// The list is moved in the left.
        /// </summary>
        Right
    }
}
