/*
 * Hosts a tab strip (TabControlCore) docked at the top or bottom and shows one content control at
 * a time filling the remaining space. tabPages holds the contents in tab order. order keeps a
 * parallel recency rank per tab, with the highest being the most recent, and it picks the tab to
 * show after a removal. Strip events for selection, removal and swapping flow into the same core
 * methods as the public API. The shown content is kept at Controls index 0, which
 * RemoveActiveTabPage relies on.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


namespace ComCtrlsNet
{
  public class TabControlContainer : Control
  {
    private System.ComponentModel.Container components;
    private TabControlCore tcc;
    private TabsPositionType tabsPosition;
    private bool shrinking;
    private List<Control> tabPages;
    /// <summary>
    /// Parallel to tabPages; values run 0 to Count-1, with Count-1 for the most recently selected
    /// tab.
    /// </summary>
    private List<int> order; //Order defines the order that the tabitems was recently selected
    private bool hidden;

    public TabControlContainer(TabsPositionType tabsPosition, bool shrinking)
    {
      // Any exception during setup is written to the console and not rethrown.
      try
      {
        SetStyle(ControlStyles.DoubleBuffer, true);
        SetStyle(ControlStyles.AllPaintingInWmPaint, true);
        SetStyle(ControlStyles.UserPaint, true);
        SetStyle(ControlStyles.Selectable, false);

        this.tabsPosition = tabsPosition;
        this.shrinking = shrinking;
        tabPages = new List<Control>();
        order = new List<int>();

        InitializeComponent();

        tcc.TabsShrinking = this.shrinking;

        if (this.tabsPosition == TabsPositionType.Top)
        {
          tcc.TabsPosition = TabsPositionType.Top;
          tcc.Dock = DockStyle.Top;
        }
        else
        {
          tcc.TabsPosition = TabsPositionType.Bottom;
          tcc.Dock = DockStyle.Bottom;
        }

        // These handlers keep tabPages and order in step with actions in the strip; Dispose
        // unhooks them.
        tcc.SelectedTabItemChanged += new TabChangedEventHandler(tcc_tabChanged);
        tcc.TabItemRemoved += new TabRemovedEventHandler(tcc_tabRemoved);
        tcc.TabSwapped += new TabSwappedEventHandler(tcc_tabSwapped);
      }
      catch (Exception e)
      {
        Console.WriteLine(e.Message);
      }

    }

    public TabControlContainer()
      : this(TabsPositionType.Top, false)
    {
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
        if (tcc != null)
        {
          tcc.SelectedTabItemChanged -= tcc_tabChanged;
          tcc.TabItemRemoved -= tcc_tabRemoved;
          tcc.TabSwapped -= tcc_tabSwapped;
          tcc.Dispose();
          tcc = null;
        }
      }
      base.Dispose(disposing);
    }

    public Control.ControlCollection TabItems
    {
      get
      {
        return tcc.TabItems;
      }
    }

    private void InitializeComponent()
    {
      this.tcc = new ComCtrlsNet.TabControlCore();
      this.SuspendLayout();
      // 
      // TabControlCore
      // 
      this.tcc.ActiveTabItem = -1;
      this.tcc.Name = "tcc";
      this.tcc.Size = new System.Drawing.Size(400, 24);
      this.tcc.TabIndex = 0;
      this.tcc.TabsShrinking = false;
      // 
      // TabControlContainer
      // 
      this.BackColor = System.Drawing.SystemColors.Control;
      this.Controls.AddRange(new System.Windows.Forms.Control[] { tcc});
      this.Name = "TabControlContainer";
      this.Size = new System.Drawing.Size(400, 400);
      this.ResumeLayout(false);
    }

    public Boolean Hidden
    {
      get
      {
        return hidden;
      }
      set
      {
        if (value != hidden)
        {
          hidden = value;
          // Hiding removes only the strip and leaves the content. Re-adding puts the strip at the
          // end of Controls, and the content at index 0 is brought to front.
          if (value && Controls.Contains(tcc))
          {
            Controls.Remove(tcc);
          }
          else if ((!value) && !Controls.Contains(tcc))
          {
            SuspendLayout();
            Controls.Add(tcc);
            if (Controls.Count > 1)
            {
              Controls[0].BringToFront();
            }
            ResumeLayout();
          }
        }
      }
    }

    public bool ActiveBold
    {
      get { return tcc.ActiveBold; }
      set { tcc.ActiveBold = value; }
    }

    /// <summary>
    /// These hide Control's own events and forward subscriptions to the strip, so handlers fire for
    /// mouse actions on the tabs, not on the content area.
    /// </summary>
    public event MouseEventHandler MouseUp
    {
      add { tcc.MouseUp += value; }
      remove { tcc.MouseUp -= value; }
    }

    public event MouseEventHandler MouseDown
    {
      add { tcc.MouseDown += value; }
      remove { tcc.MouseDown -= value; }
    }

    public event MouseEventHandler MouseMove
    {
      add { tcc.MouseMove += value; }
      remove { tcc.MouseMove -= value; }
    }

    public event EventHandler DoubleClick
    {
      add { tcc.DoubleClick += value; }
      remove { tcc.DoubleClick -= value; }
    }

    public event TabSwappingEventHandler TabSwapping
    {
      add { tcc.TabSwapping += value; }
      remove { tcc.TabSwapping -= value; }
    }

    public event TabSwappedEventHandler TabSwapped
    {
      add { tcc.TabSwapped += value; }
      remove { tcc.TabSwapped -= value; }
    }

    private void tcc_tabChanged(int oldIndex, int newIndex)
    {
      selectTabItemCore(oldIndex, newIndex, true);
    }

    private void tcc_tabRemoved(int index)
    {
      removeTabItemCore(index);
    }

    private void tcc_tabSwapped(int index1, int index2)
    {
      // The strip has already swapped its tabs, so only the lists are swapped here.
      swapTabItemsCore(index1, index2, false);
    }

    #region Core methods

    /// <summary>
    /// Removes the shown content at index 0; when the strip itself is at index 0, no content is
    /// shown and nothing is removed.
    /// </summary>
    private void RemoveActiveTabPage()
    {
      if (Controls.Count > 0 && Controls.IndexOf(tcc) != 0)
      {
        Controls.RemoveAt(0);
      }
    }

    private void showTabItem(Control tabContent)
    {
      RemoveActiveTabPage();
      // Fill docking gives the content the space left by the strip; BringToFront puts it at index
      // 0 for the next RemoveActiveTabPage.
      tabContent.Dock = DockStyle.Fill;
      Controls.Add(tabContent);
      tabContent.BringToFront();
    }

    ///   <summary>
    ///   Inserts a tab with its content at the given position and shows the content.
    ///   </summary>
    ///   <param name="index">The position that tabContent will take</param>
    ///   <param name="tabContent">The control that will be inserted</param>
    ///   <param name="bitmap">The image that will be in the tab</param>
    ///   <param name="text">The text that will be in the tab</param>
    private void insertTabItemCore(int index, Control tabContent, Bitmap bitmap, String text)
    {
      tcc.insertTabItem(index, bitmap, text);
      Control content = tabContent;
      SuspendLayout();
      showTabItem(content);
      ResumeLayout();

      tabPages.Insert(index, tabContent);
      // The new tab gets rank order.Count, making it the most recent; with ranks [0,1], the
      // inserted tab gets 2.
      order.Insert(index, order.Count);
    }

    /// <summary>
    /// Drops the tab and its rank, closes the gap by lowering higher ranks, then shows the tab with
    /// the highest remaining rank. Example: ranks [2,0,1], remove index 0, remaining [0,1], index 1
    /// is shown.
    /// </summary>
    private void removeTabItemCore(int index)
    {
      if (index >= 0 && index < tabPages.Count)
      {
        tcc.removeTabItem(index);
        tabPages.RemoveAt(index);
        int maxOrder = 0;
        int indexOfMaxOrder = 0;
        int order2Remove = order[index];
        order.RemoveAt(index);
        for (int i = 0; i < order.Count; i++)
        {
          if (order[i] > order2Remove)
          {
            order[i] = order[i] - 1;
          }
          if (order[i] > maxOrder)
          {
            indexOfMaxOrder = i;
            maxOrder = order[i];
          }
        }

        SuspendLayout();
        RemoveActiveTabPage();
        // When no tabs remain, indexOfMaxOrder stays 0 and nothing is shown.
        if (indexOfMaxOrder < tabPages.Count)
        {
          Control content = tabPages[indexOfMaxOrder];
          showTabItem(content);
          tcc.ActiveTabItem = indexOfMaxOrder;
          ResumeLayout();
          content.Focus();
        }
        else
        {
          ResumeLayout();
        }
      }
    }

    /// <summary>
    /// Content is swapped in only when the index changes, but the rank always updates. Ranks above
    /// the selected tab's old rank drop by one, and it gets Count-1. Example: [0,2,1] select 0
    /// gives [2,1,0].
    /// </summary>
    private void selectTabItemCore(int oldIndex, int index, bool focus)
    {
      if (index >= 0 && index < tabPages.Count)
      {
        Control content = tabPages[index];
        if (oldIndex != index)
        {
          SuspendLayout();
          showTabItem(content);
          tcc.ActiveTabItem = index;
          ResumeLayout();
        }
        if (focus)
        {
          content.Focus();
        }

        int order2Change = order[index];
        for (int i = 0; i < order.Count; i++)
        {
          if (order[i] > order2Change)
          {
            order[i] = order[i] - 1;
          }
        }
        order[index] = order.Count - 1;
      }
    }

    private void swapTabItemsCore(int index1, int index2, bool updatetcc)
    {
      // Out-of-range or equal indices leave everything unchanged.
      if (index1 >= 0 && index1 < tabPages.Count
        && index2 >= 0 && index2 < tabPages.Count
        && index1 != index2)
      {
        Control tp1 = tabPages[index1];
        Control tp2 = tabPages[index2];
        tabPages.RemoveAt(index1);
        tabPages.Insert(index1, tp2);
        tabPages.RemoveAt(index2);
        tabPages.Insert(index2, tp1);

        // Ranks are swapped too so each rank stays with its content.
        int order1 = order[index1];
        int order2 = order[index2];
        order[index1] = order2;
        order[index2] = order1;

        if(updatetcc)
        {
          tcc.swapTabItems(index1, index2);
        }
      }
    }

    #endregion

    public List<Control> TabPages
    {
      get
      {
        return this.tabPages;
      }
    }

    public Control SelectedTabItem
    {
      get
      {
        int tci = tcc.ActiveTabItem;
        if (tci >= 0 && tci < tabPages.Count)
        {
          return tabPages[tcc.ActiveTabItem] as Control;
        }
        return null;
      }
      set
      {
        if (tabPages.Count > 0)
        {
          // A control not in the list gives -1, which selectTabItemCore ignores.
          int tci = tabPages.IndexOf(value);
          SelectedTabIndex = tci;
        }
      }
    }

    public int SelectedTabIndex
    {
      get
      {
        return tcc.ActiveTabItem;
      }
      set
      {
        // Passing the active index as oldIndex means reselecting it skips re-showing but still
        // raises its rank; focus is not moved.
        selectTabItemCore(SelectedTabIndex, value, false);
      }
    }

    /// <summary>
    /// Wraps from the first tab to the last.
    /// </summary>
    public void SelectPreviousTabItem()
    {
      int tci = SelectedTabIndex - 1;
      if (tci >= 0)
      {
        selectTabItemCore(SelectedTabIndex, tci, true);
      }
      else
      {
        selectTabItemCore(SelectedTabIndex, tabPages.Count - 1, true);
      }
    }

    /// <summary>
    /// Wraps from the last tab to the first; with no tabs, index 0 is out of range and ignored.
    /// </summary>
    public void SelectNextTabItem()
    {
      int tci = SelectedTabIndex + 1;
      if (tci < tabPages.Count)
      {
        selectTabItemCore(SelectedTabIndex, tci, true);
      }
      else
      {
        selectTabItemCore(SelectedTabIndex, 0, true);
      }
    }

    public void addTabItem(Bitmap bitmap, String text, Control tabContent)
    {
      insertTabItemCore(tabPages.Count, tabContent, bitmap, text);
    }

    public void removeTabItem(int index)
    {
      removeTabItemCore(index);
    }

    public void selectTabItem(int index, bool focus = true)
    {
      // oldIndex -1 forces the content to be shown again even when index is already active.
      selectTabItemCore(-1, index, focus);
    }

    public void swapTabItems(int index1, int index2)
    {
      swapTabItemsCore(index1, index2, true);
    }

    public void insertTabItem(int index, Bitmap bitmap, String text, Control tabContent)
    {
      insertTabItemCore(index, tabContent, bitmap, text);
    }

  }
}
