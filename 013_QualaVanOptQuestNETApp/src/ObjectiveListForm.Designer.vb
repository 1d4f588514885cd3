Partial Class ObjectiveListForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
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

	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents DeleteBtn As System.Windows.Forms.Button
	Friend WithEvents ModifyBtn As System.Windows.Forms.Button
	Friend WithEvents AddBtn As System.Windows.Forms.Button
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents LabelObjective As System.Windows.Forms.Label
	Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
	Friend WithEvents ObjectiveListGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ObjectiveListForm))
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.DeleteBtn = New System.Windows.Forms.Button
		Me.ModifyBtn = New System.Windows.Forms.Button
		Me.AddBtn = New System.Windows.Forms.Button
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.ObjectiveListGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.LabelObjective = New System.Windows.Forms.Label
		Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		CType(Me.ObjectiveListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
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
		Me.Panel2.Controls.Add(Me.ObjectiveListGrid)
		Me.Panel2.Controls.Add(Me.LabelObjective)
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
		'ObjectiveListGrid
		'
		Me.ObjectiveListGrid.AccessibleDescription = resources.GetString("ObjectiveListGrid.AccessibleDescription")
		Me.ObjectiveListGrid.AccessibleName = resources.GetString("ObjectiveListGrid.AccessibleName")
		Me.ObjectiveListGrid.AllowAddNew = CType(resources.GetObject("ObjectiveListGrid.AllowAddNew"), Boolean)
		Me.ObjectiveListGrid.AllowArrows = CType(resources.GetObject("ObjectiveListGrid.AllowArrows"), Boolean)
		Me.ObjectiveListGrid.AllowColMove = CType(resources.GetObject("ObjectiveListGrid.AllowColMove"), Boolean)
		Me.ObjectiveListGrid.AllowColSelect = CType(resources.GetObject("ObjectiveListGrid.AllowColSelect"), Boolean)
		Me.ObjectiveListGrid.AllowDelete = CType(resources.GetObject("ObjectiveListGrid.AllowDelete"), Boolean)
		Me.ObjectiveListGrid.AllowDrag = CType(resources.GetObject("ObjectiveListGrid.AllowDrag"), Boolean)
		Me.ObjectiveListGrid.AllowFilter = CType(resources.GetObject("ObjectiveListGrid.AllowFilter"), Boolean)
		Me.ObjectiveListGrid.AllowHorizontalSplit = CType(resources.GetObject("ObjectiveListGrid.AllowHorizontalSplit"), Boolean)
		Me.ObjectiveListGrid.AllowRowSelect = CType(resources.GetObject("ObjectiveListGrid.AllowRowSelect"), Boolean)
		Me.ObjectiveListGrid.AllowSort = CType(resources.GetObject("ObjectiveListGrid.AllowSort"), Boolean)
		Me.ObjectiveListGrid.AllowUpdate = CType(resources.GetObject("ObjectiveListGrid.AllowUpdate"), Boolean)
		Me.ObjectiveListGrid.AllowUpdateOnBlur = CType(resources.GetObject("ObjectiveListGrid.AllowUpdateOnBlur"), Boolean)
		Me.ObjectiveListGrid.AllowVerticalSplit = CType(resources.GetObject("ObjectiveListGrid.AllowVerticalSplit"), Boolean)
		Me.ObjectiveListGrid.AlternatingRows = CType(resources.GetObject("ObjectiveListGrid.AlternatingRows"), Boolean)
		Me.ObjectiveListGrid.Anchor = CType(resources.GetObject("ObjectiveListGrid.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.ObjectiveListGrid.BackColor = System.Drawing.SystemColors.Window
		Me.ObjectiveListGrid.BackgroundImage = CType(resources.GetObject("ObjectiveListGrid.BackgroundImage"), System.Drawing.Image)
		Me.ObjectiveListGrid.BorderStyle = CType(resources.GetObject("ObjectiveListGrid.BorderStyle"), System.Windows.Forms.BorderStyle)
		Me.ObjectiveListGrid.Caption = resources.GetString("ObjectiveListGrid.Caption")
		Me.ObjectiveListGrid.CaptionHeight = CType(resources.GetObject("ObjectiveListGrid.CaptionHeight"), Integer)
		Me.ObjectiveListGrid.CellTipsDelay = CType(resources.GetObject("ObjectiveListGrid.CellTipsDelay"), Integer)
		Me.ObjectiveListGrid.CellTipsWidth = CType(resources.GetObject("ObjectiveListGrid.CellTipsWidth"), Integer)
		Me.ObjectiveListGrid.ChildGrid = CType(resources.GetObject("ObjectiveListGrid.ChildGrid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
		Me.ObjectiveListGrid.CollapseColor = CType(resources.GetObject("ObjectiveListGrid.CollapseColor"), System.Drawing.Color)
		Me.ObjectiveListGrid.ColumnFooters = CType(resources.GetObject("ObjectiveListGrid.ColumnFooters"), Boolean)
		Me.ObjectiveListGrid.ColumnHeaders = CType(resources.GetObject("ObjectiveListGrid.ColumnHeaders"), Boolean)
		Me.ObjectiveListGrid.DefColWidth = CType(resources.GetObject("ObjectiveListGrid.DefColWidth"), Integer)
		Me.ObjectiveListGrid.Dock = CType(resources.GetObject("ObjectiveListGrid.Dock"), System.Windows.Forms.DockStyle)
		Me.ObjectiveListGrid.EditDropDown = CType(resources.GetObject("ObjectiveListGrid.EditDropDown"), Boolean)
		Me.ObjectiveListGrid.EmptyRows = CType(resources.GetObject("ObjectiveListGrid.EmptyRows"), Boolean)
		Me.ObjectiveListGrid.Enabled = CType(resources.GetObject("ObjectiveListGrid.Enabled"), Boolean)
		Me.ErrorProvider1.SetError(Me.ObjectiveListGrid, resources.GetString("ObjectiveListGrid.Error"))
		Me.ObjectiveListGrid.ExpandColor = CType(resources.GetObject("ObjectiveListGrid.ExpandColor"), System.Drawing.Color)
		Me.ObjectiveListGrid.ExposeCellMode = CType(resources.GetObject("ObjectiveListGrid.ExposeCellMode"), C1.Win.C1TrueDBGrid.ExposeCellModeEnum)
		Me.ObjectiveListGrid.ExtendRightColumn = CType(resources.GetObject("ObjectiveListGrid.ExtendRightColumn"), Boolean)
		Me.ObjectiveListGrid.FetchRowStyles = CType(resources.GetObject("ObjectiveListGrid.FetchRowStyles"), Boolean)
		Me.ObjectiveListGrid.FilterBar = CType(resources.GetObject("ObjectiveListGrid.FilterBar"), Boolean)
		Me.ObjectiveListGrid.FlatStyle = CType(resources.GetObject("ObjectiveListGrid.FlatStyle"), C1.Win.C1TrueDBGrid.FlatModeEnum)
		Me.ObjectiveListGrid.Font = CType(resources.GetObject("ObjectiveListGrid.Font"), System.Drawing.Font)
		Me.ObjectiveListGrid.GroupByAreaVisible = CType(resources.GetObject("ObjectiveListGrid.GroupByAreaVisible"), Boolean)
		Me.ObjectiveListGrid.GroupByCaption = resources.GetString("ObjectiveListGrid.GroupByCaption")
		Me.ErrorProvider1.SetIconAlignment(Me.ObjectiveListGrid, CType(resources.GetObject("ObjectiveListGrid.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
		Me.ErrorProvider1.SetIconPadding(Me.ObjectiveListGrid, CType(resources.GetObject("ObjectiveListGrid.IconPadding"), Integer))
		Me.ObjectiveListGrid.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
		Me.ObjectiveListGrid.ImeMode = CType(resources.GetObject("ObjectiveListGrid.ImeMode"), System.Windows.Forms.ImeMode)
		Me.ObjectiveListGrid.LinesPerRow = CType(resources.GetObject("ObjectiveListGrid.LinesPerRow"), Integer)
		Me.ObjectiveListGrid.Location = CType(resources.GetObject("ObjectiveListGrid.Location"), System.Drawing.Point)
		Me.ObjectiveListGrid.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.ObjectiveListGrid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.ObjectiveListGrid.Name = "ObjectiveListGrid"
		Me.ObjectiveListGrid.PictureAddnewRow = CType(resources.GetObject("ObjectiveListGrid.PictureAddnewRow"), System.Drawing.Image)
		Me.ObjectiveListGrid.PictureCurrentRow = CType(resources.GetObject("ObjectiveListGrid.PictureCurrentRow"), System.Drawing.Image)
		Me.ObjectiveListGrid.PictureFilterBar = CType(resources.GetObject("ObjectiveListGrid.PictureFilterBar"), System.Drawing.Image)
		Me.ObjectiveListGrid.PictureFooterRow = CType(resources.GetObject("ObjectiveListGrid.PictureFooterRow"), System.Drawing.Image)
		Me.ObjectiveListGrid.PictureHeaderRow = CType(resources.GetObject("ObjectiveListGrid.PictureHeaderRow"), System.Drawing.Image)
		Me.ObjectiveListGrid.PictureModifiedRow = CType(resources.GetObject("ObjectiveListGrid.PictureModifiedRow"), System.Drawing.Image)
		Me.ObjectiveListGrid.PictureStandardRow = CType(resources.GetObject("ObjectiveListGrid.PictureStandardRow"), System.Drawing.Image)
		Me.ObjectiveListGrid.PreviewInfo.AllowSizing = CType(resources.GetObject("ObjectiveListGrid.PreviewInfo.AllowSizing"), Boolean)
		Me.ObjectiveListGrid.PreviewInfo.Caption = resources.GetString("ObjectiveListGrid.PreviewInfo.Caption")
		Me.ObjectiveListGrid.PreviewInfo.Location = CType(resources.GetObject("ObjectiveListGrid.PreviewInfo.Location"), System.Drawing.Point)
		Me.ObjectiveListGrid.PreviewInfo.Size = CType(resources.GetObject("ObjectiveListGrid.PreviewInfo.Size"), System.Drawing.Size)
		Me.ObjectiveListGrid.PreviewInfo.ToolBars = CType(resources.GetObject("ObjectiveListGrid.PreviewInfo.ToolBars"), Boolean)
		Me.ObjectiveListGrid.PreviewInfo.UIStrings.Content = CType(resources.GetObject("ObjectiveListGrid.PreviewInfo.UIStrings.Content"), String())
		Me.ObjectiveListGrid.PreviewInfo.ZoomFactor = CType(resources.GetObject("ObjectiveListGrid.PreviewInfo.ZoomFactor"), Double)
		Me.ObjectiveListGrid.PrintInfo.MaxRowHeight = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.MaxRowHeight"), Integer)
		Me.ObjectiveListGrid.PrintInfo.OwnerDrawPageFooter = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.OwnerDrawPageFooter"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.OwnerDrawPageHeader = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.OwnerDrawPageHeader"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.PageFooter = resources.GetString("ObjectiveListGrid.PrintInfo.PageFooter")
		Me.ObjectiveListGrid.PrintInfo.PageFooterHeight = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.PageFooterHeight"), Integer)
		Me.ObjectiveListGrid.PrintInfo.PageHeader = resources.GetString("ObjectiveListGrid.PrintInfo.PageHeader")
		Me.ObjectiveListGrid.PrintInfo.PageHeaderHeight = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.PageHeaderHeight"), Integer)
		Me.ObjectiveListGrid.PrintInfo.PrintHorizontalSplits = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.PrintHorizontalSplits"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.ProgressCaption = resources.GetString("ObjectiveListGrid.PrintInfo.ProgressCaption")
		Me.ObjectiveListGrid.PrintInfo.RepeatColumnFooters = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.RepeatColumnFooters"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.RepeatColumnHeaders = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.RepeatColumnHeaders"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.RepeatGridHeader = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.RepeatGridHeader"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.RepeatSplitHeaders = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.RepeatSplitHeaders"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.ShowOptionsDialog = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.ShowOptionsDialog"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.ShowProgressForm = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.ShowProgressForm"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.ShowSelection = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.ShowSelection"), Boolean)
		Me.ObjectiveListGrid.PrintInfo.UseGridColors = CType(resources.GetObject("ObjectiveListGrid.PrintInfo.UseGridColors"), Boolean)
		Me.ObjectiveListGrid.RecordSelectors = CType(resources.GetObject("ObjectiveListGrid.RecordSelectors"), Boolean)
		Me.ObjectiveListGrid.RecordSelectorWidth = CType(resources.GetObject("ObjectiveListGrid.RecordSelectorWidth"), Integer)
		Me.ObjectiveListGrid.RightToLeft = CType(resources.GetObject("ObjectiveListGrid.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.ObjectiveListGrid.RowDivider.Color = CType(resources.GetObject("resource.Color"), System.Drawing.Color)
		Me.ObjectiveListGrid.RowDivider.Style = CType(resources.GetObject("resource.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
		Me.ObjectiveListGrid.RowHeight = CType(resources.GetObject("ObjectiveListGrid.RowHeight"), Integer)
		Me.ObjectiveListGrid.RowSubDividerColor = CType(resources.GetObject("ObjectiveListGrid.RowSubDividerColor"), System.Drawing.Color)
		Me.ObjectiveListGrid.ScrollTips = CType(resources.GetObject("ObjectiveListGrid.ScrollTips"), Boolean)
		Me.ObjectiveListGrid.ScrollTrack = CType(resources.GetObject("ObjectiveListGrid.ScrollTrack"), Boolean)
		Me.ObjectiveListGrid.Size = CType(resources.GetObject("ObjectiveListGrid.Size"), System.Drawing.Size)
		Me.ObjectiveListGrid.SpringMode = CType(resources.GetObject("ObjectiveListGrid.SpringMode"), Boolean)
		Me.ObjectiveListGrid.TabAcrossSplits = CType(resources.GetObject("ObjectiveListGrid.TabAcrossSplits"), Boolean)
		Me.ObjectiveListGrid.TabIndex = CType(resources.GetObject("ObjectiveListGrid.TabIndex"), Integer)
		Me.ObjectiveListGrid.TabStop = False
		Me.ObjectiveListGrid.Text = resources.GetString("ObjectiveListGrid.Text")
		Me.ObjectiveListGrid.ViewCaptionWidth = CType(resources.GetObject("ObjectiveListGrid.ViewCaptionWidth"), Integer)
		Me.ObjectiveListGrid.ViewColumnWidth = CType(resources.GetObject("ObjectiveListGrid.ViewColumnWidth"), Integer)
		Me.ObjectiveListGrid.Visible = CType(resources.GetObject("ObjectiveListGrid.Visible"), Boolean)
		Me.ObjectiveListGrid.WrapCellPointer = CType(resources.GetObject("ObjectiveListGrid.WrapCellPointer"), Boolean)
		Me.ObjectiveListGrid.PropBag = resources.GetString("ObjectiveListGrid.PropBag")
		'
		'LabelObjective
		'
		Me.LabelObjective.AccessibleDescription = resources.GetString("LabelObjective.AccessibleDescription")
		Me.LabelObjective.AccessibleName = resources.GetString("LabelObjective.AccessibleName")
		Me.LabelObjective.Anchor = CType(resources.GetObject("LabelObjective.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.LabelObjective.AutoSize = CType(resources.GetObject("LabelObjective.AutoSize"), Boolean)
		Me.LabelObjective.Dock = CType(resources.GetObject("LabelObjective.Dock"), System.Windows.Forms.DockStyle)
		Me.LabelObjective.Enabled = CType(resources.GetObject("LabelObjective.Enabled"), Boolean)
		Me.ErrorProvider1.SetError(Me.LabelObjective, resources.GetString("LabelObjective.Error"))
		Me.LabelObjective.Font = CType(resources.GetObject("LabelObjective.Font"), System.Drawing.Font)
		Me.ErrorProvider1.SetIconAlignment(Me.LabelObjective, CType(resources.GetObject("LabelObjective.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
		Me.ErrorProvider1.SetIconPadding(Me.LabelObjective, CType(resources.GetObject("LabelObjective.IconPadding"), Integer))
		Me.LabelObjective.Image = CType(resources.GetObject("LabelObjective.Image"), System.Drawing.Image)
		Me.LabelObjective.ImageAlign = CType(resources.GetObject("LabelObjective.ImageAlign"), System.Drawing.ContentAlignment)
		Me.LabelObjective.ImageIndex = CType(resources.GetObject("LabelObjective.ImageIndex"), Integer)
		Me.LabelObjective.ImeMode = CType(resources.GetObject("LabelObjective.ImeMode"), System.Windows.Forms.ImeMode)
		Me.LabelObjective.Location = CType(resources.GetObject("LabelObjective.Location"), System.Drawing.Point)
		Me.LabelObjective.Name = "LabelObjective"
		Me.LabelObjective.RightToLeft = CType(resources.GetObject("LabelObjective.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.LabelObjective.Size = CType(resources.GetObject("LabelObjective.Size"), System.Drawing.Size)
		Me.LabelObjective.TabIndex = CType(resources.GetObject("LabelObjective.TabIndex"), Integer)
		Me.LabelObjective.Text = resources.GetString("LabelObjective.Text")
		Me.LabelObjective.TextAlign = CType(resources.GetObject("LabelObjective.TextAlign"), System.Drawing.ContentAlignment)
		Me.LabelObjective.Visible = CType(resources.GetObject("LabelObjective.Visible"), Boolean)
		'
		'ErrorProvider1
		'
		Me.ErrorProvider1.ContainerControl = Me
		Me.ErrorProvider1.Icon = CType(resources.GetObject("ErrorProvider1.Icon"), System.Drawing.Icon)
		'
		'ObjectiveListForm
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
		Me.Name = "ObjectiveListForm"
		Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
		Me.Text = resources.GetString("$this.Text")
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		CType(Me.ObjectiveListGrid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
