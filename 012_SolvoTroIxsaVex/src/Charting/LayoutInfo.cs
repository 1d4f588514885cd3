using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting {
  /// <summary>
  /// Holds the layout information for one of the standard layouts provided
  /// for use with the ListBox. These items are required for the standard
  /// layouts to be drawn to the properties box.  
  /// </summary>
  internal class LayoutInfo {
    // <summary>
    // the name of the layout, used to find the image of the layout
    // </summary>
    public string name;
    // <summary>
    // the Chart Layout Propert Page Name for this layout
    // </summary>
    public string propertyPageName;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartTitle starts from left side
    // </summary>
    public float titleX = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartTitle starts from top
    // </summary>
    public float titleY = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartTitle takes in width
    // </summary>
    public float titleWidth = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartTitle takes in height
    // </summary>
    public float titleHeight = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartLegend starts from left side
    // </summary>
    public float legendX = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartLegend starts from top
    // </summary>
    public float legendY = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartLegend takes in width
    // </summary>
    public float legendWidth = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartLegend takes in height
    // </summary>
    public float legendHeight = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartGrid starts from left side
    // </summary>
    public float gridX = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartGrid starts from top
    // </summary>
    public float gridY = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartGrid takes in width
    // </summary>
    public float gridWidth = 0;
    // <summary>
    // The percent (from 0 to 1.0) of the chart that the ChartGrid takes in height
    // </summary>
    public float gridHeight = 0;
  }

}
