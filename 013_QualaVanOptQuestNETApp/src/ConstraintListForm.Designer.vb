Partial Class ConstraintListForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents ModifyBtn As System.Windows.Forms.Button
    Friend WithEvents AddBtn As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelConstraint As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ConstraintListGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ConstraintListForm))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DeleteBtn = New System.Windows.Forms.Button
        Me.ModifyBtn = New System.Windows.Forms.Button
        Me.AddBtn = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ConstraintListGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.LabelConstraint = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ConstraintListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.Panel1.Controls.Add(Me.DeleteBtn)
        Me.Panel1.Controls.Add(Me.ModifyBtn)
        Me.Panel1.Controls.Add(Me.AddBtn)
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
        'DeleteBtn
        '
        Me.DeleteBtn.AccessibleDescription = resources.GetString("DeleteBtn.AccessibleDescription")
        Me.DeleteBtn.AccessibleName = resources.GetString("DeleteBtn.AccessibleName")
        Me.DeleteBtn.Anchor = CType(resources.GetObject("DeleteBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DeleteBtn.BackColor = System.Drawing.SystemColors.Control
        Me.DeleteBtn.BackgroundImage = CType(resources.GetObject("DeleteBtn.BackgroundImage"), System.Drawing.Image)
        Me.DeleteBtn.Dock = CType(resources.GetObject("DeleteBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.DeleteBtn.Enabled = CType(resources.GetObject("DeleteBtn.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.DeleteBtn, resources.GetString("DeleteBtn.Error"))
        Me.DeleteBtn.FlatStyle = CType(resources.GetObject("DeleteBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.DeleteBtn.Font = CType(resources.GetObject("DeleteBtn.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.DeleteBtn, CType(resources.GetObject("DeleteBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.DeleteBtn, CType(resources.GetObject("DeleteBtn.IconPadding"), Integer))
        Me.DeleteBtn.Image = CType(resources.GetObject("DeleteBtn.Image"), System.Drawing.Image)
        Me.DeleteBtn.ImageAlign = CType(resources.GetObject("DeleteBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.DeleteBtn.ImageIndex = CType(resources.GetObject("DeleteBtn.ImageIndex"), Integer)
        Me.DeleteBtn.ImeMode = CType(resources.GetObject("DeleteBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DeleteBtn.Location = CType(resources.GetObject("DeleteBtn.Location"), System.Drawing.Point)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.RightToLeft = CType(resources.GetObject("DeleteBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DeleteBtn.Size = CType(resources.GetObject("DeleteBtn.Size"), System.Drawing.Size)
        Me.DeleteBtn.TabIndex = CType(resources.GetObject("DeleteBtn.TabIndex"), Integer)
        Me.DeleteBtn.Text = resources.GetString("DeleteBtn.Text")
        Me.DeleteBtn.TextAlign = CType(resources.GetObject("DeleteBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.DeleteBtn.Visible = CType(resources.GetObject("DeleteBtn.Visible"), Boolean)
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
        'AddBtn
        '
        Me.AddBtn.AccessibleDescription = resources.GetString("AddBtn.AccessibleDescription")
        Me.AddBtn.AccessibleName = resources.GetString("AddBtn.AccessibleName")
        Me.AddBtn.Anchor = CType(resources.GetObject("AddBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AddBtn.BackColor = System.Drawing.SystemColors.Control
        Me.AddBtn.BackgroundImage = CType(resources.GetObject("AddBtn.BackgroundImage"), System.Drawing.Image)
        Me.AddBtn.Dock = CType(resources.GetObject("AddBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.AddBtn.Enabled = CType(resources.GetObject("AddBtn.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.AddBtn, resources.GetString("AddBtn.Error"))
        Me.AddBtn.FlatStyle = CType(resources.GetObject("AddBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.AddBtn.Font = CType(resources.GetObject("AddBtn.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.AddBtn, CType(resources.GetObject("AddBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.AddBtn, CType(resources.GetObject("AddBtn.IconPadding"), Integer))
        Me.AddBtn.Image = CType(resources.GetObject("AddBtn.Image"), System.Drawing.Image)
        Me.AddBtn.ImageAlign = CType(resources.GetObject("AddBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AddBtn.ImageIndex = CType(resources.GetObject("AddBtn.ImageIndex"), Integer)
        Me.AddBtn.ImeMode = CType(resources.GetObject("AddBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AddBtn.Location = CType(resources.GetObject("AddBtn.Location"), System.Drawing.Point)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.RightToLeft = CType(resources.GetObject("AddBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AddBtn.Size = CType(resources.GetObject("AddBtn.Size"), System.Drawing.Size)
        Me.AddBtn.TabIndex = CType(resources.GetObject("AddBtn.TabIndex"), Integer)
        Me.AddBtn.Text = resources.GetString("AddBtn.Text")
        Me.AddBtn.TextAlign = CType(resources.GetObject("AddBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.AddBtn.Visible = CType(resources.GetObject("AddBtn.Visible"), Boolean)
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = CType(resources.GetObject("ImageList1.ImageSize"), System.Drawing.Size)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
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
        Me.Panel2.Controls.Add(Me.ConstraintListGrid)
        Me.Panel2.Controls.Add(Me.LabelConstraint)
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
        'ConstraintListGrid
        '
        Me.ConstraintListGrid.AccessibleDescription = resources.GetString("ConstraintListGrid.AccessibleDescription")
        Me.ConstraintListGrid.AccessibleName = resources.GetString("ConstraintListGrid.AccessibleName")
        Me.ConstraintListGrid.AllowAddNew = CType(resources.GetObject("ConstraintListGrid.AllowAddNew"), Boolean)
        Me.ConstraintListGrid.AllowArrows = CType(resources.GetObject("ConstraintListGrid.AllowArrows"), Boolean)
        Me.ConstraintListGrid.AllowColMove = CType(resources.GetObject("ConstraintListGrid.AllowColMove"), Boolean)
        Me.ConstraintListGrid.AllowColSelect = CType(resources.GetObject("ConstraintListGrid.AllowColSelect"), Boolean)
        Me.ConstraintListGrid.AllowDelete = CType(resources.GetObject("ConstraintListGrid.AllowDelete"), Boolean)
        Me.ConstraintListGrid.AllowDrag = CType(resources.GetObject("ConstraintListGrid.AllowDrag"), Boolean)
        Me.ConstraintListGrid.AllowFilter = CType(resources.GetObject("ConstraintListGrid.AllowFilter"), Boolean)
        Me.ConstraintListGrid.AllowHorizontalSplit = CType(resources.GetObject("ConstraintListGrid.AllowHorizontalSplit"), Boolean)
        Me.ConstraintListGrid.AllowRowSelect = CType(resources.GetObject("ConstraintListGrid.AllowRowSelect"), Boolean)
        Me.ConstraintListGrid.AllowSort = CType(resources.GetObject("ConstraintListGrid.AllowSort"), Boolean)
        Me.ConstraintListGrid.AllowUpdate = CType(resources.GetObject("ConstraintListGrid.AllowUpdate"), Boolean)
        Me.ConstraintListGrid.AllowUpdateOnBlur = CType(resources.GetObject("ConstraintListGrid.AllowUpdateOnBlur"), Boolean)
        Me.ConstraintListGrid.AllowVerticalSplit = CType(resources.GetObject("ConstraintListGrid.AllowVerticalSplit"), Boolean)
        Me.ConstraintListGrid.AlternatingRows = CType(resources.GetObject("ConstraintListGrid.AlternatingRows"), Boolean)
        Me.ConstraintListGrid.Anchor = CType(resources.GetObject("ConstraintListGrid.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ConstraintListGrid.BackColor = System.Drawing.SystemColors.Window
        Me.ConstraintListGrid.BackgroundImage = CType(resources.GetObject("ConstraintListGrid.BackgroundImage"), System.Drawing.Image)
        Me.ConstraintListGrid.BorderStyle = CType(resources.GetObject("ConstraintListGrid.BorderStyle"), System.Windows.Forms.BorderStyle)
        Me.ConstraintListGrid.Caption = resources.GetString("ConstraintListGrid.Caption")
        Me.ConstraintListGrid.CaptionHeight = CType(resources.GetObject("ConstraintListGrid.CaptionHeight"), Integer)
        Me.ConstraintListGrid.CellTipsDelay = CType(resources.GetObject("ConstraintListGrid.CellTipsDelay"), Integer)
        Me.ConstraintListGrid.CellTipsWidth = CType(resources.GetObject("ConstraintListGrid.CellTipsWidth"), Integer)
        Me.ConstraintListGrid.ChildGrid = CType(resources.GetObject("ConstraintListGrid.ChildGrid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Me.ConstraintListGrid.CollapseColor = CType(resources.GetObject("ConstraintListGrid.CollapseColor"), System.Drawing.Color)
        Me.ConstraintListGrid.ColumnFooters = CType(resources.GetObject("ConstraintListGrid.ColumnFooters"), Boolean)
        Me.ConstraintListGrid.ColumnHeaders = CType(resources.GetObject("ConstraintListGrid.ColumnHeaders"), Boolean)
        Me.ConstraintListGrid.DefColWidth = CType(resources.GetObject("ConstraintListGrid.DefColWidth"), Integer)
        Me.ConstraintListGrid.Dock = CType(resources.GetObject("ConstraintListGrid.Dock"), System.Windows.Forms.DockStyle)
        Me.ConstraintListGrid.EditDropDown = CType(resources.GetObject("ConstraintListGrid.EditDropDown"), Boolean)
        Me.ConstraintListGrid.EmptyRows = CType(resources.GetObject("ConstraintListGrid.EmptyRows"), Boolean)
        Me.ConstraintListGrid.Enabled = CType(resources.GetObject("ConstraintListGrid.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.ConstraintListGrid, resources.GetString("ConstraintListGrid.Error"))
        Me.ConstraintListGrid.ExpandColor = CType(resources.GetObject("ConstraintListGrid.ExpandColor"), System.Drawing.Color)
        Me.ConstraintListGrid.ExposeCellMode = CType(resources.GetObject("ConstraintListGrid.ExposeCellMode"), C1.Win.C1TrueDBGrid.ExposeCellModeEnum)
        Me.ConstraintListGrid.ExtendRightColumn = CType(resources.GetObject("ConstraintListGrid.ExtendRightColumn"), Boolean)
        Me.ConstraintListGrid.FetchRowStyles = CType(resources.GetObject("ConstraintListGrid.FetchRowStyles"), Boolean)
        Me.ConstraintListGrid.FilterBar = CType(resources.GetObject("ConstraintListGrid.FilterBar"), Boolean)
        Me.ConstraintListGrid.FlatStyle = CType(resources.GetObject("ConstraintListGrid.FlatStyle"), C1.Win.C1TrueDBGrid.FlatModeEnum)
        Me.ConstraintListGrid.Font = CType(resources.GetObject("ConstraintListGrid.Font"), System.Drawing.Font)
        Me.ConstraintListGrid.GroupByAreaVisible = CType(resources.GetObject("ConstraintListGrid.GroupByAreaVisible"), Boolean)
        Me.ConstraintListGrid.GroupByCaption = resources.GetString("ConstraintListGrid.GroupByCaption")
        Me.ErrorProvider1.SetIconAlignment(Me.ConstraintListGrid, CType(resources.GetObject("ConstraintListGrid.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.ConstraintListGrid, CType(resources.GetObject("ConstraintListGrid.IconPadding"), Integer))
        Me.ConstraintListGrid.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ConstraintListGrid.ImeMode = CType(resources.GetObject("ConstraintListGrid.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ConstraintListGrid.LinesPerRow = CType(resources.GetObject("ConstraintListGrid.LinesPerRow"), Integer)
        Me.ConstraintListGrid.Location = CType(resources.GetObject("ConstraintListGrid.Location"), System.Drawing.Point)
        Me.ConstraintListGrid.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.ConstraintListGrid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.ConstraintListGrid.Name = "ConstraintListGrid"
        Me.ConstraintListGrid.PictureAddnewRow = CType(resources.GetObject("ConstraintListGrid.PictureAddnewRow"), System.Drawing.Image)
        Me.ConstraintListGrid.PictureCurrentRow = CType(resources.GetObject("ConstraintListGrid.PictureCurrentRow"), System.Drawing.Image)
        Me.ConstraintListGrid.PictureFilterBar = CType(resources.GetObject("ConstraintListGrid.PictureFilterBar"), System.Drawing.Image)
        Me.ConstraintListGrid.PictureFooterRow = CType(resources.GetObject("ConstraintListGrid.PictureFooterRow"), System.Drawing.Image)
        Me.ConstraintListGrid.PictureHeaderRow = CType(resources.GetObject("ConstraintListGrid.PictureHeaderRow"), System.Drawing.Image)
        Me.ConstraintListGrid.PictureModifiedRow = CType(resources.GetObject("ConstraintListGrid.PictureModifiedRow"), System.Drawing.Image)
        Me.ConstraintListGrid.PictureStandardRow = CType(resources.GetObject("ConstraintListGrid.PictureStandardRow"), System.Drawing.Image)
        Me.ConstraintListGrid.PreviewInfo.AllowSizing = CType(resources.GetObject("ConstraintListGrid.PreviewInfo.AllowSizing"), Boolean)
        Me.ConstraintListGrid.PreviewInfo.Caption = resources.GetString("ConstraintListGrid.PreviewInfo.Caption")
        Me.ConstraintListGrid.PreviewInfo.Location = CType(resources.GetObject("ConstraintListGrid.PreviewInfo.Location"), System.Drawing.Point)
        Me.ConstraintListGrid.PreviewInfo.Size = CType(resources.GetObject("ConstraintListGrid.PreviewInfo.Size"), System.Drawing.Size)
        Me.ConstraintListGrid.PreviewInfo.ToolBars = CType(resources.GetObject("ConstraintListGrid.PreviewInfo.ToolBars"), Boolean)
        Me.ConstraintListGrid.PreviewInfo.UIStrings.Content = CType(resources.GetObject("ConstraintListGrid.PreviewInfo.UIStrings.Content"), String())
        Me.ConstraintListGrid.PreviewInfo.ZoomFactor = CType(resources.GetObject("ConstraintListGrid.PreviewInfo.ZoomFactor"), Double)
        Me.ConstraintListGrid.PrintInfo.MaxRowHeight = CType(resources.GetObject("ConstraintListGrid.PrintInfo.MaxRowHeight"), Integer)
        Me.ConstraintListGrid.PrintInfo.OwnerDrawPageFooter = CType(resources.GetObject("ConstraintListGrid.PrintInfo.OwnerDrawPageFooter"), Boolean)
        Me.ConstraintListGrid.PrintInfo.OwnerDrawPageHeader = CType(resources.GetObject("ConstraintListGrid.PrintInfo.OwnerDrawPageHeader"), Boolean)
        Me.ConstraintListGrid.PrintInfo.PageFooter = resources.GetString("ConstraintListGrid.PrintInfo.PageFooter")
        Me.ConstraintListGrid.PrintInfo.PageFooterHeight = CType(resources.GetObject("ConstraintListGrid.PrintInfo.PageFooterHeight"), Integer)
        Me.ConstraintListGrid.PrintInfo.PageHeader = resources.GetString("ConstraintListGrid.PrintInfo.PageHeader")
        Me.ConstraintListGrid.PrintInfo.PageHeaderHeight = CType(resources.GetObject("ConstraintListGrid.PrintInfo.PageHeaderHeight"), Integer)
        Me.ConstraintListGrid.PrintInfo.PrintHorizontalSplits = CType(resources.GetObject("ConstraintListGrid.PrintInfo.PrintHorizontalSplits"), Boolean)
        Me.ConstraintListGrid.PrintInfo.ProgressCaption = resources.GetString("ConstraintListGrid.PrintInfo.ProgressCaption")
        Me.ConstraintListGrid.PrintInfo.RepeatColumnFooters = CType(resources.GetObject("ConstraintListGrid.PrintInfo.RepeatColumnFooters"), Boolean)
        Me.ConstraintListGrid.PrintInfo.RepeatColumnHeaders = CType(resources.GetObject("ConstraintListGrid.PrintInfo.RepeatColumnHeaders"), Boolean)
        Me.ConstraintListGrid.PrintInfo.RepeatGridHeader = CType(resources.GetObject("ConstraintListGrid.PrintInfo.RepeatGridHeader"), Boolean)
        Me.ConstraintListGrid.PrintInfo.RepeatSplitHeaders = CType(resources.GetObject("ConstraintListGrid.PrintInfo.RepeatSplitHeaders"), Boolean)
        Me.ConstraintListGrid.PrintInfo.ShowOptionsDialog = CType(resources.GetObject("ConstraintListGrid.PrintInfo.ShowOptionsDialog"), Boolean)
        Me.ConstraintListGrid.PrintInfo.ShowProgressForm = CType(resources.GetObject("ConstraintListGrid.PrintInfo.ShowProgressForm"), Boolean)
        Me.ConstraintListGrid.PrintInfo.ShowSelection = CType(resources.GetObject("ConstraintListGrid.PrintInfo.ShowSelection"), Boolean)
        Me.ConstraintListGrid.PrintInfo.UseGridColors = CType(resources.GetObject("ConstraintListGrid.PrintInfo.UseGridColors"), Boolean)
        Me.ConstraintListGrid.RecordSelectors = CType(resources.GetObject("ConstraintListGrid.RecordSelectors"), Boolean)
        Me.ConstraintListGrid.RecordSelectorWidth = CType(resources.GetObject("ConstraintListGrid.RecordSelectorWidth"), Integer)
        Me.ConstraintListGrid.RightToLeft = CType(resources.GetObject("ConstraintListGrid.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ConstraintListGrid.RowDivider.Color = CType(resources.GetObject("resource.Color"), System.Drawing.Color)
        Me.ConstraintListGrid.RowDivider.Style = CType(resources.GetObject("resource.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
        Me.ConstraintListGrid.RowHeight = CType(resources.GetObject("ConstraintListGrid.RowHeight"), Integer)
        Me.ConstraintListGrid.RowSubDividerColor = CType(resources.GetObject("ConstraintListGrid.RowSubDividerColor"), System.Drawing.Color)
        Me.ConstraintListGrid.ScrollTips = CType(resources.GetObject("ConstraintListGrid.ScrollTips"), Boolean)
        Me.ConstraintListGrid.ScrollTrack = CType(resources.GetObject("ConstraintListGrid.ScrollTrack"), Boolean)
        Me.ConstraintListGrid.Size = CType(resources.GetObject("ConstraintListGrid.Size"), System.Drawing.Size)
        Me.ConstraintListGrid.SpringMode = CType(resources.GetObject("ConstraintListGrid.SpringMode"), Boolean)
        Me.ConstraintListGrid.TabAcrossSplits = CType(resources.GetObject("ConstraintListGrid.TabAcrossSplits"), Boolean)
        Me.ConstraintListGrid.TabIndex = CType(resources.GetObject("ConstraintListGrid.TabIndex"), Integer)
        Me.ConstraintListGrid.TabStop = False
        Me.ConstraintListGrid.Text = resources.GetString("ConstraintListGrid.Text")
        Me.ConstraintListGrid.ViewCaptionWidth = CType(resources.GetObject("ConstraintListGrid.ViewCaptionWidth"), Integer)
        Me.ConstraintListGrid.ViewColumnWidth = CType(resources.GetObject("ConstraintListGrid.ViewColumnWidth"), Integer)
        Me.ConstraintListGrid.Visible = CType(resources.GetObject("ConstraintListGrid.Visible"), Boolean)
        Me.ConstraintListGrid.WrapCellPointer = CType(resources.GetObject("ConstraintListGrid.WrapCellPointer"), Boolean)
        Me.ConstraintListGrid.PropBag = resources.GetString("ConstraintListGrid.PropBag")
        '
        'LabelConstraint
        '
        Me.LabelConstraint.AccessibleDescription = resources.GetString("LabelConstraint.AccessibleDescription")
        Me.LabelConstraint.AccessibleName = resources.GetString("LabelConstraint.AccessibleName")
        Me.LabelConstraint.Anchor = CType(resources.GetObject("LabelConstraint.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelConstraint.AutoSize = CType(resources.GetObject("LabelConstraint.AutoSize"), Boolean)
        Me.LabelConstraint.Dock = CType(resources.GetObject("LabelConstraint.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelConstraint.Enabled = CType(resources.GetObject("LabelConstraint.Enabled"), Boolean)
        Me.ErrorProvider1.SetError(Me.LabelConstraint, resources.GetString("LabelConstraint.Error"))
        Me.LabelConstraint.Font = CType(resources.GetObject("LabelConstraint.Font"), System.Drawing.Font)
        Me.ErrorProvider1.SetIconAlignment(Me.LabelConstraint, CType(resources.GetObject("LabelConstraint.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrorProvider1.SetIconPadding(Me.LabelConstraint, CType(resources.GetObject("LabelConstraint.IconPadding"), Integer))
        Me.LabelConstraint.Image = CType(resources.GetObject("LabelConstraint.Image"), System.Drawing.Image)
        Me.LabelConstraint.ImageAlign = CType(resources.GetObject("LabelConstraint.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelConstraint.ImageIndex = CType(resources.GetObject("LabelConstraint.ImageIndex"), Integer)
        Me.LabelConstraint.ImeMode = CType(resources.GetObject("LabelConstraint.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelConstraint.Location = CType(resources.GetObject("LabelConstraint.Location"), System.Drawing.Point)
        Me.LabelConstraint.Name = "LabelConstraint"
        Me.LabelConstraint.RightToLeft = CType(resources.GetObject("LabelConstraint.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelConstraint.Size = CType(resources.GetObject("LabelConstraint.Size"), System.Drawing.Size)
        Me.LabelConstraint.TabIndex = CType(resources.GetObject("LabelConstraint.TabIndex"), Integer)
        Me.LabelConstraint.Text = resources.GetString("LabelConstraint.Text")
        Me.LabelConstraint.TextAlign = CType(resources.GetObject("LabelConstraint.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelConstraint.Visible = CType(resources.GetObject("LabelConstraint.Visible"), Boolean)
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.Icon = CType(resources.GetObject("ErrorProvider1.Icon"), System.Drawing.Icon)
        '
        'ConstraintListForm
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
        Me.Name = "ConstraintListForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.ConstraintListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
