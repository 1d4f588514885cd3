namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// A delegate specifing the selected item changed event.
    /// </summary>
    /// <param name="sender">The event sender.</param>
    /// <param name="args">The arguments</param>
    public delegate void SelectedItemChangedHandler(object sender, ItemSelectedArgs args);
}
