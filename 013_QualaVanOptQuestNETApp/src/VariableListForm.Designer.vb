Partial Class VariableListForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ' Form overrides dispose to clean up the component list.
    ' This routine used by the VS Windows Form designer
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VariableListForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ClearAllBtn = New System.Windows.Forms.Button
        Me.ModifyBtn = New System.Windows.Forms.Button
        Me.SelectAllBtn = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.BtnAddArray = New System.Windows.Forms.Button
        Me.VarListGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.LabelVariable = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.VarListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = CType(resources.GetObject("ImageList1.ImageSize"), System.Drawing.Size)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = resources.GetString("Panel1.AccessibleDescription")
        Me.Panel1.AccessibleName = resources.GetString("Panel1.AccessibleName")
        Me.Panel1.Anchor = CType(resources.GetObject("Panel1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = CType(resources.GetObject("Panel1.AutoScroll"), Boolean)
        Me.Panel1.AutoScrollMargin = CType(resources.GetObject("Panel1.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel1.AutoScrollMinSize = CType(resources.GetObject("Panel1.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.ClearAllBtn)
        Me.Panel1.Controls.Add(Me.ModifyBtn)
        Me.Panel1.Controls.Add(Me.SelectAllBtn)
        Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel1.Enabled = CType(resources.GetObject("Panel1.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.Panel1, resources.GetString("Panel1.Error"))
        Me.Panel1.Font = CType(resources.GetObject("Panel1.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.Panel1, CType(resources.GetObject("Panel1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.Panel1, CType(resources.GetObject("Panel1.IconPadding"), Integer))
        Me.Panel1.ImeMode = CType(resources.GetObject("Panel1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel1.Location = CType(resources.GetObject("Panel1.Location"), System.Drawing.Point)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = CType(resources.GetObject("Panel1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.TabIndex = CType(resources.GetObject("Panel1.TabIndex"), Integer)
        Me.Panel1.Text = resources.GetString("Panel1.Text")
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'ClearAllBtn
        '
        Me.ClearAllBtn.AccessibleDescription = resources.GetString("ClearAllBtn.AccessibleDescription")
        Me.ClearAllBtn.AccessibleName = resources.GetString("ClearAllBtn.AccessibleName")
        Me.ClearAllBtn.Anchor = CType(resources.GetObject("ClearAllBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ClearAllBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ClearAllBtn.BackgroundImage = CType(resources.GetObject("ClearAllBtn.BackgroundImage"), System.Drawing.Image)
        Me.ClearAllBtn.Dock = CType(resources.GetObject("ClearAllBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.ClearAllBtn.Enabled = CType(resources.GetObject("ClearAllBtn.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.ClearAllBtn, resources.GetString("ClearAllBtn.Error"))
        Me.ClearAllBtn.FlatStyle = CType(resources.GetObject("ClearAllBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ClearAllBtn.Font = CType(resources.GetObject("ClearAllBtn.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.ClearAllBtn, CType(resources.GetObject("ClearAllBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.ClearAllBtn, CType(resources.GetObject("ClearAllBtn.IconPadding"), Integer))
        Me.ClearAllBtn.Image = CType(resources.GetObject("ClearAllBtn.Image"), System.Drawing.Image)
        Me.ClearAllBtn.ImageAlign = CType(resources.GetObject("ClearAllBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ClearAllBtn.ImageIndex = CType(resources.GetObject("ClearAllBtn.ImageIndex"), Integer)
        Me.ClearAllBtn.ImeMode = CType(resources.GetObject("ClearAllBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ClearAllBtn.Location = CType(resources.GetObject("ClearAllBtn.Location"), System.Drawing.Point)
        Me.ClearAllBtn.Name = "ClearAllBtn"
        Me.ClearAllBtn.RightToLeft = CType(resources.GetObject("ClearAllBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ClearAllBtn.Size = CType(resources.GetObject("ClearAllBtn.Size"), System.Drawing.Size)
        Me.ClearAllBtn.TabIndex = CType(resources.GetObject("ClearAllBtn.TabIndex"), Integer)
        Me.ClearAllBtn.Text = resources.GetString("ClearAllBtn.Text")
        Me.ClearAllBtn.TextAlign = CType(resources.GetObject("ClearAllBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.ClearAllBtn.Visible = CType(resources.GetObject("ClearAllBtn.Visible"), Boolean)
        '
        'ModifyBtn
        '
        Me.ModifyBtn.AccessibleDescription = resources.GetString("ModifyBtn.AccessibleDescription")
        Me.ModifyBtn.AccessibleName = resources.GetString("ModifyBtn.AccessibleName")
        Me.ModifyBtn.Anchor = CType(resources.GetObject("ModifyBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ModifyBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ModifyBtn.BackgroundImage = CType(resources.GetObject("ModifyBtn.BackgroundImage"), System.Drawing.Image)
        Me.ModifyBtn.Dock = CType(resources.GetObject("ModifyBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.ModifyBtn.Enabled = CType(resources.GetObject("ModifyBtn.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.ModifyBtn, resources.GetString("ModifyBtn.Error"))
        Me.ModifyBtn.FlatStyle = CType(resources.GetObject("ModifyBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ModifyBtn.Font = CType(resources.GetObject("ModifyBtn.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.ModifyBtn, CType(resources.GetObject("ModifyBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.ModifyBtn, CType(resources.GetObject("ModifyBtn.IconPadding"), Integer))
        Me.ModifyBtn.Image = CType(resources.GetObject("ModifyBtn.Image"), System.Drawing.Image)
        Me.ModifyBtn.ImageAlign = CType(resources.GetObject("ModifyBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ModifyBtn.ImageIndex = CType(resources.GetObject("ModifyBtn.ImageIndex"), Integer)
        Me.ModifyBtn.ImeMode = CType(resources.GetObject("ModifyBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ModifyBtn.Location = CType(resources.GetObject("ModifyBtn.Location"), System.Drawing.Point)
        Me.ModifyBtn.Name = "ModifyBtn"
        Me.ModifyBtn.RightToLeft = CType(resources.GetObject("ModifyBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ModifyBtn.Size = CType(resources.GetObject("ModifyBtn.Size"), System.Drawing.Size)
        Me.ModifyBtn.TabIndex = CType(resources.GetObject("ModifyBtn.TabIndex"), Integer)
        Me.ModifyBtn.Text = resources.GetString("ModifyBtn.Text")
        Me.ModifyBtn.TextAlign = CType(resources.GetObject("ModifyBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.ModifyBtn.Visible = CType(resources.GetObject("ModifyBtn.Visible"), Boolean)
        '
        'SelectAllBtn
        '
        Me.SelectAllBtn.AccessibleDescription = resources.GetString("SelectAllBtn.AccessibleDescription")
        Me.SelectAllBtn.AccessibleName = resources.GetString("SelectAllBtn.AccessibleName")
        Me.SelectAllBtn.Anchor = CType(resources.GetObject("SelectAllBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.SelectAllBtn.BackColor = System.Drawing.SystemColors.Control
        Me.SelectAllBtn.BackgroundImage = CType(resources.GetObject("SelectAllBtn.BackgroundImage"), System.Drawing.Image)
        Me.SelectAllBtn.Dock = CType(resources.GetObject("SelectAllBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.SelectAllBtn.Enabled = CType(resources.GetObject("SelectAllBtn.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.SelectAllBtn, resources.GetString("SelectAllBtn.Error"))
        Me.SelectAllBtn.FlatStyle = CType(resources.GetObject("SelectAllBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.SelectAllBtn.Font = CType(resources.GetObject("SelectAllBtn.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.SelectAllBtn, CType(resources.GetObject("SelectAllBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.SelectAllBtn, CType(resources.GetObject("SelectAllBtn.IconPadding"), Integer))
        Me.SelectAllBtn.Image = CType(resources.GetObject("SelectAllBtn.Image"), System.Drawing.Image)
        Me.SelectAllBtn.ImageAlign = CType(resources.GetObject("SelectAllBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.SelectAllBtn.ImageIndex = CType(resources.GetObject("SelectAllBtn.ImageIndex"), Integer)
        Me.SelectAllBtn.ImeMode = CType(resources.GetObject("SelectAllBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.SelectAllBtn.Location = CType(resources.GetObject("SelectAllBtn.Location"), System.Drawing.Point)
        Me.SelectAllBtn.Name = "SelectAllBtn"
        Me.SelectAllBtn.RightToLeft = CType(resources.GetObject("SelectAllBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SelectAllBtn.Size = CType(resources.GetObject("SelectAllBtn.Size"), System.Drawing.Size)
        Me.SelectAllBtn.TabIndex = CType(resources.GetObject("SelectAllBtn.TabIndex"), Integer)
        Me.SelectAllBtn.Text = resources.GetString("SelectAllBtn.Text")
        Me.SelectAllBtn.TextAlign = CType(resources.GetObject("SelectAllBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.SelectAllBtn.Visible = CType(resources.GetObject("SelectAllBtn.Visible"), Boolean)
        '
        'Panel2
        '
        Me.Panel2.AccessibleDescription = resources.GetString("Panel2.AccessibleDescription")
        Me.Panel2.AccessibleName = resources.GetString("Panel2.AccessibleName")
        Me.Panel2.Anchor = CType(resources.GetObject("Panel2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoScroll = CType(resources.GetObject("Panel2.AutoScroll"), Boolean)
        Me.Panel2.AutoScrollMargin = CType(resources.GetObject("Panel2.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel2.AutoScrollMinSize = CType(resources.GetObject("Panel2.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.Controls.Add(Me.BtnAddArray)
        Me.Panel2.Controls.Add(Me.VarListGrid)
        Me.Panel2.Controls.Add(Me.LabelVariable)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.Dock = CType(resources.GetObject("Panel2.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel2.Enabled = CType(resources.GetObject("Panel2.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.Panel2, resources.GetString("Panel2.Error"))
        Me.Panel2.Font = CType(resources.GetObject("Panel2.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.Panel2, CType(resources.GetObject("Panel2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.Panel2, CType(resources.GetObject("Panel2.IconPadding"), Integer))
        Me.Panel2.ImeMode = CType(resources.GetObject("Panel2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel2.Location = CType(resources.GetObject("Panel2.Location"), System.Drawing.Point)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.RightToLeft = CType(resources.GetObject("Panel2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel2.Size = CType(resources.GetObject("Panel2.Size"), System.Drawing.Size)
        Me.Panel2.TabIndex = CType(resources.GetObject("Panel2.TabIndex"), Integer)
        Me.Panel2.Text = resources.GetString("Panel2.Text")
        Me.Panel2.Visible = CType(resources.GetObject("Panel2.Visible"), Boolean)
        '
        'BtnAddArray
        '
        Me.BtnAddArray.AccessibleDescription = resources.GetString("BtnAddArray.AccessibleDescription")
        Me.BtnAddArray.AccessibleName = resources.GetString("BtnAddArray.AccessibleName")
        Me.BtnAddArray.Anchor = CType(resources.GetObject("BtnAddArray.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnAddArray.BackgroundImage = CType(resources.GetObject("BtnAddArray.BackgroundImage"), System.Drawing.Image)
        Me.BtnAddArray.Dock = CType(resources.GetObject("BtnAddArray.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnAddArray.Enabled = CType(resources.GetObject("BtnAddArray.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.BtnAddArray, resources.GetString("BtnAddArray.Error"))
        Me.BtnAddArray.FlatStyle = CType(resources.GetObject("BtnAddArray.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnAddArray.Font = CType(resources.GetObject("BtnAddArray.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.BtnAddArray, CType(resources.GetObject("BtnAddArray.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.BtnAddArray, CType(resources.GetObject("BtnAddArray.IconPadding"), Integer))
        Me.BtnAddArray.Image = CType(resources.GetObject("BtnAddArray.Image"), System.Drawing.Image)
        Me.BtnAddArray.ImageAlign = CType(resources.GetObject("BtnAddArray.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnAddArray.ImageIndex = CType(resources.GetObject("BtnAddArray.ImageIndex"), Integer)
        Me.BtnAddArray.ImeMode = CType(resources.GetObject("BtnAddArray.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnAddArray.Location = CType(resources.GetObject("BtnAddArray.Location"), System.Drawing.Point)
        Me.BtnAddArray.Name = "BtnAddArray"
        Me.BtnAddArray.RightToLeft = CType(resources.GetObject("BtnAddArray.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnAddArray.Size = CType(resources.GetObject("BtnAddArray.Size"), System.Drawing.Size)
        Me.BtnAddArray.TabIndex = CType(resources.GetObject("BtnAddArray.TabIndex"), Integer)
        Me.BtnAddArray.Text = resources.GetString("BtnAddArray.Text")
        Me.BtnAddArray.TextAlign = CType(resources.GetObject("BtnAddArray.TextAlign"), System.Drawing.ContentAlignment)
        Me.BtnAddArray.Visible = CType(resources.GetObject("BtnAddArray.Visible"), Boolean)
        '
        'VarListGrid
        '
        Me.VarListGrid.AccessibleDescription = resources.GetString("VarListGrid.AccessibleDescription")
        Me.VarListGrid.AccessibleName = resources.GetString("VarListGrid.AccessibleName")
        Me.VarListGrid.AllowAddNew = CType(resources.GetObject("VarListGrid.AllowAddNew"), Boolean)
        Me.VarListGrid.AllowArrows = CType(resources.GetObject("VarListGrid.AllowArrows"), Boolean)
        Me.VarListGrid.AllowColMove = CType(resources.GetObject("VarListGrid.AllowColMove"), Boolean)
        Me.VarListGrid.AllowColSelect = CType(resources.GetObject("VarListGrid.AllowColSelect"), Boolean)
        Me.VarListGrid.AllowDelete = CType(resources.GetObject("VarListGrid.AllowDelete"), Boolean)
        Me.VarListGrid.AllowDrag = CType(resources.GetObject("VarListGrid.AllowDrag"), Boolean)
        Me.VarListGrid.AllowFilter = CType(resources.GetObject("VarListGrid.AllowFilter"), Boolean)
        Me.VarListGrid.AllowHorizontalSplit = CType(resources.GetObject("VarListGrid.AllowHorizontalSplit"), Boolean)
        Me.VarListGrid.AllowRowSelect = CType(resources.GetObject("VarListGrid.AllowRowSelect"), Boolean)
        Me.VarListGrid.AllowSort = CType(resources.GetObject("VarListGrid.AllowSort"), Boolean)
        Me.VarListGrid.AllowUpdate = CType(resources.GetObject("VarListGrid.AllowUpdate"), Boolean)
        Me.VarListGrid.AllowUpdateOnBlur = CType(resources.GetObject("VarListGrid.AllowUpdateOnBlur"), Boolean)
        Me.VarListGrid.AllowVerticalSplit = CType(resources.GetObject("VarListGrid.AllowVerticalSplit"), Boolean)
        Me.VarListGrid.AlternatingRows = CType(resources.GetObject("VarListGrid.AlternatingRows"), Boolean)
        Me.VarListGrid.Anchor = CType(resources.GetObject("VarListGrid.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.VarListGrid.BackColor = System.Drawing.SystemColors.Window
        Me.VarListGrid.BackgroundImage = CType(resources.GetObject("VarListGrid.BackgroundImage"), System.Drawing.Image)
        Me.VarListGrid.BorderStyle = CType(resources.GetObject("VarListGrid.BorderStyle"), System.Windows.Forms.BorderStyle)
        Me.VarListGrid.Caption = resources.GetString("VarListGrid.Caption")
        Me.VarListGrid.CaptionHeight = CType(resources.GetObject("VarListGrid.CaptionHeight"), Integer)
        Me.VarListGrid.CellTipsDelay = CType(resources.GetObject("VarListGrid.CellTipsDelay"), Integer)
        Me.VarListGrid.CellTipsWidth = CType(resources.GetObject("VarListGrid.CellTipsWidth"), Integer)
        Me.VarListGrid.ChildGrid = CType(resources.GetObject("VarListGrid.ChildGrid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Me.VarListGrid.CollapseColor = CType(resources.GetObject("VarListGrid.CollapseColor"), System.Drawing.Color)
        Me.VarListGrid.ColumnFooters = CType(resources.GetObject("VarListGrid.ColumnFooters"), Boolean)
        Me.VarListGrid.ColumnHeaders = CType(resources.GetObject("VarListGrid.ColumnHeaders"), Boolean)
        Me.VarListGrid.DefColWidth = CType(resources.GetObject("VarListGrid.DefColWidth"), Integer)
        Me.VarListGrid.Dock = CType(resources.GetObject("VarListGrid.Dock"), System.Windows.Forms.DockStyle)
        Me.VarListGrid.EditDropDown = CType(resources.GetObject("VarListGrid.EditDropDown"), Boolean)
        Me.VarListGrid.EmptyRows = CType(resources.GetObject("VarListGrid.EmptyRows"), Boolean)
        Me.VarListGrid.Enabled = CType(resources.GetObject("VarListGrid.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.VarListGrid, resources.GetString("VarListGrid.Error"))
        Me.VarListGrid.ExpandColor = CType(resources.GetObject("VarListGrid.ExpandColor"), System.Drawing.Color)
        Me.VarListGrid.ExposeCellMode = CType(resources.GetObject("VarListGrid.ExposeCellMode"), C1.Win.C1TrueDBGrid.ExposeCellModeEnum)
        Me.VarListGrid.ExtendRightColumn = CType(resources.GetObject("VarListGrid.ExtendRightColumn"), Boolean)
        Me.VarListGrid.FetchRowStyles = CType(resources.GetObject("VarListGrid.FetchRowStyles"), Boolean)
        Me.VarListGrid.FilterBar = CType(resources.GetObject("VarListGrid.FilterBar"), Boolean)
        Me.VarListGrid.FlatStyle = CType(resources.GetObject("VarListGrid.FlatStyle"), C1.Win.C1TrueDBGrid.FlatModeEnum)
        Me.VarListGrid.Font = CType(resources.GetObject("VarListGrid.Font"), System.Drawing.Font)
        Me.VarListGrid.GroupByAreaVisible = CType(resources.GetObject("VarListGrid.GroupByAreaVisible"), Boolean)
        Me.VarListGrid.GroupByCaption = resources.GetString("VarListGrid.GroupByCaption")
        Me.ErrorProvider1.SetIconAlignment(Me.VarListGrid, CType(resources.GetObject("VarListGrid.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.VarListGrid, CType(resources.GetObject("VarListGrid.IconPadding"), Integer))
        Me.VarListGrid.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.VarListGrid.ImeMode = CType(resources.GetObject("VarListGrid.ImeMode"), System.Windows.Forms.ImeMode)
        Me.VarListGrid.LinesPerRow = CType(resources.GetObject("VarListGrid.LinesPerRow"), Integer)
        Me.VarListGrid.Location = CType(resources.GetObject("VarListGrid.Location"), System.Drawing.Point)
        Me.VarListGrid.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        Me.VarListGrid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.VarListGrid.Name = "VarListGrid"
        Me.VarListGrid.PictureAddnewRow = CType(resources.GetObject("VarListGrid.PictureAddnewRow"), System.Drawing.Image)
        Me.VarListGrid.PictureCurrentRow = CType(resources.GetObject("VarListGrid.PictureCurrentRow"), System.Drawing.Image)
        Me.VarListGrid.PictureFilterBar = CType(resources.GetObject("VarListGrid.PictureFilterBar"), System.Drawing.Image)
        Me.VarListGrid.PictureFooterRow = CType(resources.GetObject("VarListGrid.PictureFooterRow"), System.Drawing.Image)
        Me.VarListGrid.PictureHeaderRow = CType(resources.GetObject("VarListGrid.PictureHeaderRow"), System.Drawing.Image)
        Me.VarListGrid.PictureModifiedRow = CType(resources.GetObject("VarListGrid.PictureModifiedRow"), System.Drawing.Image)
        Me.VarListGrid.PictureStandardRow = CType(resources.GetObject("VarListGrid.PictureStandardRow"), System.Drawing.Image)
        Me.VarListGrid.PreviewInfo.AllowSizing = CType(resources.GetObject("VarListGrid.PreviewInfo.AllowSizing"), Boolean)
        Me.VarListGrid.PreviewInfo.Caption = resources.GetString("VarListGrid.PreviewInfo.Caption")
        Me.VarListGrid.PreviewInfo.Location = CType(resources.GetObject("VarListGrid.PreviewInfo.Location"), System.Drawing.Point)
        Me.VarListGrid.PreviewInfo.Size = CType(resources.GetObject("VarListGrid.PreviewInfo.Size"), System.Drawing.Size)
        Me.VarListGrid.PreviewInfo.ToolBars = CType(resources.GetObject("VarListGrid.PreviewInfo.ToolBars"), Boolean)
        Me.VarListGrid.PreviewInfo.UIStrings.Content = CType(resources.GetObject("VarListGrid.PreviewInfo.UIStrings.Content"), String())
        Me.VarListGrid.PreviewInfo.ZoomFactor = CType(resources.GetObject("VarListGrid.PreviewInfo.ZoomFactor"), Double)
        Me.VarListGrid.PrintInfo.MaxRowHeight = CType(resources.GetObject("VarListGrid.PrintInfo.MaxRowHeight"), Integer)
        Me.VarListGrid.PrintInfo.OwnerDrawPageFooter = CType(resources.GetObject("VarListGrid.PrintInfo.OwnerDrawPageFooter"), Boolean)
        Me.VarListGrid.PrintInfo.OwnerDrawPageHeader = CType(resources.GetObject("VarListGrid.PrintInfo.OwnerDrawPageHeader"), Boolean)
        Me.VarListGrid.PrintInfo.PageFooter = resources.GetString("VarListGrid.PrintInfo.PageFooter")
        Me.VarListGrid.PrintInfo.PageFooterHeight = CType(resources.GetObject("VarListGrid.PrintInfo.PageFooterHeight"), Integer)
        Me.VarListGrid.PrintInfo.PageHeader = resources.GetString("VarListGrid.PrintInfo.PageHeader")
        Me.VarListGrid.PrintInfo.PageHeaderHeight = CType(resources.GetObject("VarListGrid.PrintInfo.PageHeaderHeight"), Integer)
        Me.VarListGrid.PrintInfo.PrintHorizontalSplits = CType(resources.GetObject("VarListGrid.PrintInfo.PrintHorizontalSplits"), Boolean)
        Me.VarListGrid.PrintInfo.ProgressCaption = resources.GetString("VarListGrid.PrintInfo.ProgressCaption")
        Me.VarListGrid.PrintInfo.RepeatColumnFooters = CType(resources.GetObject("VarListGrid.PrintInfo.RepeatColumnFooters"), Boolean)
        Me.VarListGrid.PrintInfo.RepeatColumnHeaders = CType(resources.GetObject("VarListGrid.PrintInfo.RepeatColumnHeaders"), Boolean)
        Me.VarListGrid.PrintInfo.RepeatGridHeader = CType(resources.GetObject("VarListGrid.PrintInfo.RepeatGridHeader"), Boolean)
        Me.VarListGrid.PrintInfo.RepeatSplitHeaders = CType(resources.GetObject("VarListGrid.PrintInfo.RepeatSplitHeaders"), Boolean)
        Me.VarListGrid.PrintInfo.ShowOptionsDialog = CType(resources.GetObject("VarListGrid.PrintInfo.ShowOptionsDialog"), Boolean)
        Me.VarListGrid.PrintInfo.ShowProgressForm = CType(resources.GetObject("VarListGrid.PrintInfo.ShowProgressForm"), Boolean)
        Me.VarListGrid.PrintInfo.ShowSelection = CType(resources.GetObject("VarListGrid.PrintInfo.ShowSelection"), Boolean)
        Me.VarListGrid.PrintInfo.UseGridColors = CType(resources.GetObject("VarListGrid.PrintInfo.UseGridColors"), Boolean)
        Me.VarListGrid.RecordSelectors = CType(resources.GetObject("VarListGrid.RecordSelectors"), Boolean)
        Me.VarListGrid.RecordSelectorWidth = CType(resources.GetObject("VarListGrid.RecordSelectorWidth"), Integer)
        Me.VarListGrid.RightToLeft = CType(resources.GetObject("VarListGrid.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.VarListGrid.RowDivider.Color = CType(resources.GetObject("resource.Color"), System.Drawing.Color)
        Me.VarListGrid.RowDivider.Style = CType(resources.GetObject("resource.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
        Me.VarListGrid.RowHeight = CType(resources.GetObject("VarListGrid.RowHeight"), Integer)
        Me.VarListGrid.RowSubDividerColor = CType(resources.GetObject("VarListGrid.RowSubDividerColor"), System.Drawing.Color)
        Me.VarListGrid.ScrollTips = CType(resources.GetObject("VarListGrid.ScrollTips"), Boolean)
        Me.VarListGrid.ScrollTrack = CType(resources.GetObject("VarListGrid.ScrollTrack"), Boolean)
        Me.VarListGrid.Size = CType(resources.GetObject("VarListGrid.Size"), System.Drawing.Size)
        Me.VarListGrid.SpringMode = CType(resources.GetObject("VarListGrid.SpringMode"), Boolean)
        Me.VarListGrid.TabAcrossSplits = CType(resources.GetObject("VarListGrid.TabAcrossSplits"), Boolean)
        Me.VarListGrid.TabIndex = CType(resources.GetObject("VarListGrid.TabIndex"), Integer)
        Me.VarListGrid.TabStop = False
        Me.VarListGrid.Text = resources.GetString("VarListGrid.Text")
        Me.VarListGrid.ViewCaptionWidth = CType(resources.GetObject("VarListGrid.ViewCaptionWidth"), Integer)
        Me.VarListGrid.ViewColumnWidth = CType(resources.GetObject("VarListGrid.ViewColumnWidth"), Integer)
        Me.VarListGrid.Visible = CType(resources.GetObject("VarListGrid.Visible"), Boolean)
        Me.VarListGrid.WrapCellPointer = CType(resources.GetObject("VarListGrid.WrapCellPointer"), Boolean)
        Me.VarListGrid.PropBag = resources.GetString("VarListGrid.PropBag")
        '
        'LabelVariable
        '
        Me.LabelVariable.AccessibleDescription = resources.GetString("LabelVariable.AccessibleDescription")
        Me.LabelVariable.AccessibleName = resources.GetString("LabelVariable.AccessibleName")
        Me.LabelVariable.Anchor = CType(resources.GetObject("LabelVariable.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelVariable.AutoSize = CType(resources.GetObject("LabelVariable.AutoSize"), Boolean)
        Me.LabelVariable.Dock = CType(resources.GetObject("LabelVariable.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelVariable.Enabled = CType(resources.GetObject("LabelVariable.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.LabelVariable, resources.GetString("LabelVariable.Error"))
        Me.LabelVariable.Font = CType(resources.GetObject("LabelVariable.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.LabelVariable, CType(resources.GetObject("LabelVariable.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.LabelVariable, CType(resources.GetObject("LabelVariable.IconPadding"), Integer))
        Me.LabelVariable.Image = CType(resources.GetObject("LabelVariable.Image"), System.Drawing.Image)
        Me.LabelVariable.ImageAlign = CType(resources.GetObject("LabelVariable.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelVariable.ImageIndex = CType(resources.GetObject("LabelVariable.ImageIndex"), Integer)
        Me.LabelVariable.ImeMode = CType(resources.GetObject("LabelVariable.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelVariable.Location = CType(resources.GetObject("LabelVariable.Location"), System.Drawing.Point)
        Me.LabelVariable.Name = "LabelVariable"
        Me.LabelVariable.RightToLeft = CType(resources.GetObject("LabelVariable.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelVariable.Size = CType(resources.GetObject("LabelVariable.Size"), System.Drawing.Size)
        Me.LabelVariable.TabIndex = CType(resources.GetObject("LabelVariable.TabIndex"), Integer)
        Me.LabelVariable.Text = resources.GetString("LabelVariable.Text")
        Me.LabelVariable.TextAlign = CType(resources.GetObject("LabelVariable.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelVariable.Visible = CType(resources.GetObject("LabelVariable.Visible"), Boolean)
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.Icon = CType(resources.GetObject("ErrorProvider1.Icon"), System.Drawing.Icon)
        '
        'VariableListForm
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "VariableListForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.VarListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ModifyBtn As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelVariable As System.Windows.Forms.Label
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button
    Friend WithEvents SelectAllBtn As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents VarListGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents BtnAddArray As System.Windows.Forms.Button

#End Region

End Class
