namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// A delegate specifing the move left and move right events.
    /// </summary>
    public delegate void DragItemHandler(object sender, DragItemArgs args);
}
