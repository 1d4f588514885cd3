namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Axis modes by number; AxisDataArray is the category (data point index) mode of AxisMode.
    /// </summary>
    public enum AxisModeTypes
    {
        AxisDataArray = AxisMode.Category,
    }
}
