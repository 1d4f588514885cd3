namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// Lets the user browse for a value; returns the chosen text, or the original text when
    /// nothing was chosen.
    /// </summary>
    public delegate string BrowseTextHandler(string originalText);
}
