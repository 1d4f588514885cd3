using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Reflection;
using System.IO;

namespace SolvoTro.IxsaVex.Charting {
  // <summary>
  // QuickLayoutPage displays chart layouts that the user can choose
  // without dealing with the properties of each chart element
  // </summary>
  public class QuickLayoutPage : TabPage, IPropertyPage {

    private ListBox layoutList;
    private System.ComponentModel.Container components = null;
    private void InitializeComponent() {
      layoutList = new ListBox();
      this.SuspendLayout();
      // 
      //layoutList
      // 
      layoutList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
      layoutList.DrawMode = DrawMode.OwnerDrawVariable;
      layoutList.Location = new Point(86, 11);
      layoutList.Name = "layoutList";
      layoutList.Size = new Size(328, 408);
      layoutList.TabIndex = 1;
      layoutList.MeasureItem+= new MeasureItemEventHandler(layoutList_MeasureItem);
      layoutList.DrawItem+= new DrawItemEventHandler(layoutList_DrawItem);
      layoutList.SelectedIndexChanged+= new EventHandler(layoutList_SelectedIndexChanged);
      this.Controls.AddRange(new Control[] { layoutList });
      // 
      // QuickLayoutPage
      // 
      this.Name = "QuickLayoutPage";
      this.Size = new Size(500, 430);
      this.ResumeLayout(false);
    }

    internal int imageSize = 150;

    // <summary>
    // Default Constructor for the QuickLayoutPage
    // </summary>
    public QuickLayoutPage() {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      Text = "Quick Layout";
    }

    internal Chart chart = null;
    internal IxsaVexPropertySheet propSheet;

    // <summary>
    // Initializes the Quick Layout Property Page.  This is done to 
    // have the user select the layout for the chart class
    // </summary>
    // <param name="c">A reference to the Chart</param>
    // <param name="sheet">A reference to the property sheet of the Chart</param>
    // <returns>Nothing</returns>
    internal void InitPage(Chart c, IxsaVexPropertySheet sheet) {
      // The chart and sheet must be set before any selection, because the selection handler
      // dereferences both without checks.
      chart = c;
      propSheet = sheet;
      FillLayoutList();
    }

    // <summary>
    // FillLayoutList provides information to the standard layouts which
    // the user may select for the Chart class
    // </summary>
    internal void FillLayoutList() {
      // Clearing first lets a repeated call from InitPage leave exactly ten presets instead of
      // appending duplicates.
      layoutList.Items.Clear();
      // 1st
      LayoutInfo element1Info = new LayoutInfo();
      // In the side-by-side presets, grid, legend and title are given as fractions of the chart;
      // for example grid 0.05 to 0.75 and legend 0.80 to 0.95 leave a 0.05 gap between them.
      element1Info.gridWidth = 0.70F;
      element1Info.gridHeight = 0.75F;
      element1Info.gridX = 0.05F;
      element1Info.gridY = 0.20F;
      element1Info.legendWidth = 0.15F;
      element1Info.legendHeight = 0.55F;
      element1Info.legendX = 0.80F;
      element1Info.legendY = 0.30F;
      element1Info.titleWidth = 0.33F;
      element1Info.titleHeight = 0.10F;
      element1Info.titleX = 0.33F;
      element1Info.titleY = 0.05F;
      // This name also forms the resource file name of the preview image, so renaming it loses the
      // picture.
      element1Info.name = "LayoutGridLeftTitleTopLegendBottom";
      element1Info.propertyPageName = "Chart Layout: Grid at Left, Title at Top, Legend at Bottom";
      layoutList.Items.Add(new LayoutItem(element1Info));
      // 2nd
      LayoutInfo element2Info = new LayoutInfo();
      element2Info.gridWidth = 0.70F;
      element2Info.gridHeight = 0.75F;
      element2Info.gridX = 0.25F;
      element2Info.gridY = 0.20F;
      element2Info.legendWidth = 0.15F;
      element2Info.legendHeight = 0.55F;
      element2Info.legendX = 0.05F;
      element2Info.legendY = 0.30F;
      element2Info.titleWidth = 0.33F;
      element2Info.titleHeight = 0.10F;
      element2Info.titleX = 0.33F;
      element2Info.titleY = 0.05F;
      element2Info.name = "LayoutGridRightTitleTopLegendLeft";
      element2Info.propertyPageName = "Chart Layout: Grid at Right, Title at Top, Legend at Left";
      layoutList.Items.Add(new LayoutItem(element2Info));
      // 3rd
      LayoutInfo element3Info = new LayoutInfo();
      element3Info.gridWidth = 0.70F;
      element3Info.gridHeight = 0.75F;
      element3Info.gridX = 0.05F;
      element3Info.gridY = 0.05F;
      element3Info.legendWidth = 0.15F;
      element3Info.legendHeight = 0.55F;
      element3Info.legendX = 0.80F;
      element3Info.legendY = 0.15F;
      element3Info.titleWidth = 0.33F;
      element3Info.titleHeight = 0.10F;
      element3Info.titleX = 0.33F;
      element3Info.titleY = 0.85F;
      element3Info.name = "LayoutGridLeftTitleBottomLegendRight";
      element3Info.propertyPageName = "Chart Layout: Grid at Left, Title at Bottom, Legend at Right";
      layoutList.Items.Add(new LayoutItem(element3Info));
      // 4th
      LayoutInfo element4Info = new LayoutInfo();
      element4Info.gridWidth = 0.70F;
      element4Info.gridHeight = 0.75F;
      element4Info.gridX = 0.25F;
      element4Info.gridY = 0.05F;
      element4Info.legendWidth = 0.15F;
      element4Info.legendHeight = 0.55F;
      element4Info.legendX = 0.05F;
      element4Info.legendY = 0.15F;
      element4Info.titleWidth = 0.33F;
      element4Info.titleHeight = 0.10F;
      element4Info.titleX = 0.33F;
      element4Info.titleY = 0.85F;
      element4Info.name = "LayoutGridRightTitleBottomLegendLeft";
      element4Info.propertyPageName = "Chart Layout: Grid at Right, Title at Bottom, Legend at Left";
      layoutList.Items.Add(new LayoutItem(element4Info));
      // 5th
      LayoutInfo element5Info = new LayoutInfo();
      // In the stacked presets, each part spans the full 0.05 to 0.95 width, and three bands of
      // 0.10, 0.10 and 0.60 plus 0.05 gaps fill the height exactly.
      element5Info.gridWidth = 0.90F;
      element5Info.gridHeight = 0.60F;
      element5Info.gridX = 0.05F;
      element5Info.gridY = 0.20F;
      element5Info.legendWidth = 0.90F;
      element5Info.legendHeight = 0.10F;
      element5Info.legendX = 0.05F;
      element5Info.legendY = 0.85F;
      element5Info.titleWidth = 0.90F;
      element5Info.titleHeight = 0.10F;
      element5Info.titleX = 0.05F;
      element5Info.titleY = 0.05F;
      element5Info.name = "LayoutGridMiddleTitleTopLegendBottom";
      element5Info.propertyPageName = "Chart Layout: Grid at Middle, Title at Top, Legend at Bottom";
      layoutList.Items.Add(new LayoutItem(element5Info));
      // 6th
      LayoutInfo element6Info = new LayoutInfo();
      element6Info.gridWidth = 0.90F;
      element6Info.gridHeight = 0.60F;
      element6Info.gridX = 0.05F;
      element6Info.gridY = 0.20F;
      element6Info.legendWidth = 0.90F;
      element6Info.legendHeight = 0.10F;
      element6Info.legendX = 0.05F;
      element6Info.legendY = 0.05F;
      element6Info.titleWidth = 0.90F;
      element6Info.titleHeight = 0.10F;
      element6Info.titleX = 0.05F;
      element6Info.titleY = 0.85F;
      element6Info.name = "LayoutGridMiddleTitleBottomLegendTop";
      element6Info.propertyPageName = "Chart Layout: Grid at Middle, Title at Bottom, Legend at Top";
      layoutList.Items.Add(new LayoutItem(element6Info));
      // 7th
      LayoutInfo element7Info = new LayoutInfo();
      element7Info.gridWidth = 0.90F;
      element7Info.gridHeight = 0.60F;
      element7Info.gridX = 0.05F;
      element7Info.gridY = 0.35F;
      element7Info.legendWidth = 0.90F;
      element7Info.legendHeight = 0.10F;
      element7Info.legendX = 0.05F;
      element7Info.legendY = 0.20F;
      element7Info.titleWidth = 0.90F;
      element7Info.titleHeight = 0.10F;
      element7Info.titleX = 0.05F;
      element7Info.titleY = 0.05F;
      element7Info.name = "LayoutGridBottomTitleTopLegendMiddle";
      element7Info.propertyPageName = "Chart Layout: Grid at Bottom, Title at Top, Legend at Middle";
      layoutList.Items.Add(new LayoutItem(element7Info));
      // 8th
      LayoutInfo element8Info = new LayoutInfo();
      element8Info.gridWidth = 0.90F;
      element8Info.gridHeight = 0.60F;
      element8Info.gridX = 0.05F;
      element8Info.gridY = 0.35F;
      element8Info.legendWidth = 0.90F;
      element8Info.legendHeight = 0.10F;
      element8Info.legendX = 0.05F;
      element8Info.legendY = 0.05F;
      element8Info.titleWidth = 0.90F;
      element8Info.titleHeight = 0.10F;
      element8Info.titleX = 0.05F;
      element8Info.titleY = 0.20F;
      element8Info.name = "LayoutGridBottomTitleMiddleLegendTop";
      element8Info.propertyPageName = "Chart Layout: Grid at Bottom, Title at Middle, Legend at Top";
      layoutList.Items.Add(new LayoutItem(element8Info));
      // 9th
      LayoutInfo element9Info = new LayoutInfo();
      element9Info.gridWidth = 0.90F;
      element9Info.gridHeight = 0.60F;
      element9Info.gridX = 0.05F;
      element9Info.gridY = 0.05F;
      element9Info.legendWidth = 0.90F;
      element9Info.legendHeight = 0.10F;
      element9Info.legendX = 0.05F;
      element9Info.legendY = 0.85F;
      element9Info.titleWidth = 0.90F;
      element9Info.titleHeight = 0.10F;
      element9Info.titleX = 0.05F;
      element9Info.titleY = 0.70F;
      element9Info.name = "LayoutGridTopTitleMiddleLegendBottom";
      element9Info.propertyPageName = "Chart Layout: Grid at Top, Title at Middle, Legend at Bottom";
      layoutList.Items.Add(new LayoutItem(element9Info));
      // 10th
      LayoutInfo element10Info = new LayoutInfo();
      element10Info.gridWidth = 0.90F;
      element10Info.gridHeight = 0.60F;
      element10Info.gridX = 0.05F;
      element10Info.gridY = 0.05F;
      element10Info.legendWidth = 0.90F;
      element10Info.legendHeight = 0.10F;
      element10Info.legendX = 0.05F;
      element10Info.legendY = 0.70F;
      element10Info.titleWidth = 0.90F;
      element10Info.titleHeight = 0.10F;
      element10Info.titleX = 0.05F;
      element10Info.titleY = 0.85F;
      element10Info.name = "LayoutGridTopTitleBottomLegendMiddle";
      element10Info.propertyPageName = "Chart Layout: Grid at Top, Title at Bottom, Legend at Middle";
      layoutList.Items.Add(new LayoutItem(element10Info));
    }

    protected override void Dispose(bool disposing) {
      if(disposing) {
        if(components != null)
          components.Dispose();
      }
      base.Dispose(disposing);
    }

    // <summary>
    // Calls the UpdatePage method for the IPropertyPage interface
    // </summary>
    public void UpdatePage() {

    }

    // <summary>
    // Draws a LayoutItem of the owner drawn layoutList box: its
    // background, its property page name and its preview image.
    // Selected items get a light yellow background, bold text and
    // a black frame.
    // </summary>
    // <param name="sender">The class that called this event</param>
    // <param name="e">The arguments passed to this event</param>
    private void layoutList_DrawItem(Object sender, DrawItemEventArgs e) {
      // The list raises DrawItem with index -1 when it is empty, and there is no item to cast
      // then.
      if (e.Index < 0) return;
      LayoutItem layout = (LayoutItem)layoutList.Items[e.Index];

      Rectangle currentRect = new Rectangle(
        e.Bounds.X, 
        e.Bounds.Y, 
        e.Bounds.Width, 
        e.Bounds.Height);

      string propertyPageName = layout.layoutInfo.propertyPageName;  
      StringFormat stringFormat = new StringFormat();
      stringFormat.Alignment = StringAlignment.Near;
      stringFormat.LineAlignment = StringAlignment.Center;

      // The text starts past the image column: 10 pixels of left margin, the image width plus 10,
      // and another 10 of spacing.
      Rectangle textRect = new Rectangle(
        currentRect.X + imageSize + 30, 
        currentRect.Y, 
        currentRect.Width - imageSize - 30, 
        currentRect.Height);

      // The image box is inset by 5 pixels top and bottom, which matches the 10 extra pixels
      // MeasureItem adds to each row.
      Rectangle imageRect = new Rectangle(
        currentRect.X + 10, 
        currentRect.Y + 5, 
        imageSize + 10, 
        currentRect.Height - 10);

      // drawing for unselected item state
      if((e.State & DrawItemState.Selected) == 0) {
        // set the colors for the brushes
        Brush BackColor = new SolidBrush(Color.Gainsboro);
        Brush ForeColor = new SolidBrush(Color.Black);

        // fill the items's background with gainsboro
        e.Graphics.FillRectangle(BackColor, currentRect);
        // draw the item's text
        Font defaultFont = new Font("Arial", 9F);
        e.Graphics.DrawString(propertyPageName, defaultFont, ForeColor, 
          textRect, stringFormat);
        // draw the item's image
        e.Graphics.Flush(FlushIntention.Sync);
        // The image is drawn after the text and background, so it sits on top of the filled
        // rectangle.
        layout.DrawImage(e.Graphics, imageRect);
        BackColor.Dispose();
        ForeColor.Dispose();
      }
      // drawing for selected item state
      if((e.State & DrawItemState.Selected) != 0) {
        // Set the colors for the Brushes and Pens
        Brush BackColor = new SolidBrush(Color.LightYellow);
        Brush ForeColor = new SolidBrush(Color.Black);
        Pen LinePen = new Pen(Color.Black , 1F);
        // Fill the item's background with light yellow
        e.Graphics.FillRectangle(BackColor, currentRect);
        // Draw the layoutList box item's text
        Font boldFont = new Font("Arial", 9F, FontStyle.Bold);
        e.Graphics.DrawString(propertyPageName, boldFont, ForeColor, 
          textRect, stringFormat);
        e.Graphics.DrawRectangle(LinePen, currentRect);
        e.Graphics.Flush(FlushIntention.Sync);
        layout.DrawImage(e.Graphics, imageRect);
        BackColor.Dispose();
        ForeColor.Dispose();
        LinePen.Dispose();
      }
      // The focus rectangle and the grey border are drawn for both states, after the
      // state-specific painting.
      e.DrawFocusRectangle();
      Pen BorderPen = new Pen(Color.DarkGray , 1F);
      e.Graphics.DrawRectangle(BorderPen, currentRect);
      BorderPen.Dispose();
    }


    // <summary>
    // This event is fired whenever the layoutList box is needed to display
    // the measurement of a value item in its ListBox.  The event litsener
    // for the layoutList box has been initialized in QuickLayoutPage.cs
    // </summary>
    // <param name="sender">The class that called this event</param>
    // <param name="e">The arguments passed to this event</param>
    // <returns>Returns nothing, just sets the ItemHeight</returns>
    private void layoutList_MeasureItem(Object sender, MeasureItemEventArgs e) {
      // Every row gets the same height, imageSize plus a 10 pixel margin, so a 150 pixel preview
      // yields 160 pixel rows.
      e.ItemHeight = imageSize + 10;
    }
    
    // <summary>
    // The event listener that is fired when a different item is selected in the
    // QuickLayoutPage's list box
    // </summary>
    // <param name="sender">The object that tells the event who called it</param>
    // <param name="e">Any arguments that are passed in</param>
    private void layoutList_SelectedIndexChanged(Object sender, System.EventArgs e) {
      // Clearing the selection reports an index of -1, which has no layout to apply.
      if (layoutList.SelectedIndex < 0) return;
      LayoutItem le = (LayoutItem)layoutList.Items[layoutList.SelectedIndex];

      // Every fraction is scaled by the chart's current size, so a 400x300 chart with titleX 0.33
      // puts the title at x = 132.
      float chartWidth = chart.Size.Width;
      float chartHeight = chart.Size.Height;

      // Casting to int truncates, so parts can fall a pixel short of the intended edge; the gaps
      // between presets absorb this.
      chart.ChartTitle.Location = 
        new Point((int)(le.layoutInfo.titleX*chartWidth), 
        (int)(le.layoutInfo.titleY*chartHeight));
      chart.ChartTitle.Size = 
        new Size((int)(le.layoutInfo.titleWidth*chartWidth), 
        (int)(le.layoutInfo.titleHeight*chartHeight));

      chart.Legend.Location = 
        new Point((int)(le.layoutInfo.legendX*chartWidth), 
        (int)(le.layoutInfo.legendY*chartHeight));
      chart.Legend.Size = 
        new Size((int)(le.layoutInfo.legendWidth*chartWidth), 
        (int)(le.layoutInfo.legendHeight*chartHeight));


      chart.Grid.Location = 
        new Point((int)(le.layoutInfo.gridX*chartWidth), 
        (int)(le.layoutInfo.gridY*chartHeight));
      chart.Grid.Size = 
        new Size((int)(le.layoutInfo.gridWidth*chartWidth), 
        (int)(le.layoutInfo.gridHeight*chartHeight));

      // Other pages show the title, legend and grid bounds, so they are refreshed after all three
      // parts are moved.
      propSheet.UpdatePages();
    }



  }


  // <summary>
  // A Layout Item is an object that falls into the ListBox of the 
  // Quick Layout Page. It will draw itself to the properties box
  // and report back the settings of the layout chosen when the property
  // sheet is updated
  // </summary>
  internal class LayoutItem {
    // <summary>
    // A reference to the layout's data is stored here
    // </summary>
    internal LayoutInfo layoutInfo;
    internal Bitmap bitmap = null;
    
    // <summary>
    // The Layout Item's constructor.  It stores the layout data
    // filled in by the Quick Layout Page.
    // </summary>
    public LayoutItem(LayoutInfo info) {
      layoutInfo = info;
    }

    internal void DrawImage(Graphics g, Rectangle rect) {
      // Read in the image and draw it to the properties box.
      if (bitmap == null) {
	// The manifest resource name is this prefix plus the layout name plus ".Png"; a missing
	// resource leaves bitmap null and the preview blank.
	string resourcePath = "SolvoTro.IxsaVex.Charting.Charting.PropertyDialogs.LayoutImages.";
	resourcePath += layoutInfo.name;
	resourcePath += ".Png";
	Stream imgStream = Assembly.GetExecutingAssembly().
	  GetManifestResourceStream(resourcePath);
	
	if (imgStream != null) {
	  bitmap = new Bitmap(imgStream);
	}
      }
      if (bitmap != null) {
	// The image is drawn at its own size from the rectangle's corner, not scaled to the rectangle.
	g.DrawImage(bitmap, new Point(rect.X, rect.Y));     
      }
      g.Flush(FlushIntention.Sync);
    } 
  }


}
