namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// A delegate specifing the selected name changed event.
    /// </summary>
    /// <param name="sender">The event sender.</param>
    /// <param name="args">The arguments.</param>
    public delegate void SelectedNameChangedHandler ( object sender, SegmentedNameSelectedArgs args );
}
