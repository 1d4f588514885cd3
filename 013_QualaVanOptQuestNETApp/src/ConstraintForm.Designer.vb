Option Explicit On 
Option Strict On

Partial Public Class ConstraintForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ConstraintForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.ExprTxt = New System.Windows.Forms.TextBox
        Me.ExpLbl = New System.Windows.Forms.Label
        Me.BtnCheckExp = New System.Windows.Forms.Button
        Me.DescrText = New System.Windows.Forms.TextBox
        Me.DescrLbl = New System.Windows.Forms.Label
        Me.NameText = New System.Windows.Forms.TextBox
        Me.NameLbl = New System.Windows.Forms.Label
        Me.MaximizeBtn = New System.Windows.Forms.RadioButton
        Me.MinimizeBtn = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.SumAllBtn = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ErrProvider = New System.Windows.Forms.ErrorProvider
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnDtoR = New System.Windows.Forms.Button
        Me.BtnRtoD = New System.Windows.Forms.Button
        Me.BtnGE = New System.Windows.Forms.Button
        Me.BtnEq = New System.Windows.Forms.Button
        Me.BtnLE = New System.Windows.Forms.Button
        Me.BtnAtan2 = New System.Windows.Forms.Button
        Me.BtnAtan = New System.Windows.Forms.Button
        Me.BtnAcos = New System.Windows.Forms.Button
        Me.BtnAsin = New System.Windows.Forms.Button
        Me.BtnTanh = New System.Windows.Forms.Button
        Me.BtnCosh = New System.Windows.Forms.Button
        Me.BtnSinh = New System.Windows.Forms.Button
        Me.BtnTan = New System.Windows.Forms.Button
        Me.BtnCos = New System.Windows.Forms.Button
        Me.BtnSin = New System.Windows.Forms.Button
        Me.BtnCeil = New System.Windows.Forms.Button
        Me.BtnE = New System.Windows.Forms.Button
        Me.BtnFloor = New System.Windows.Forms.Button
        Me.BtnMod = New System.Windows.Forms.Button
        Me.BtnRand = New System.Windows.Forms.Button
        Me.BtnPi = New System.Windows.Forms.Button
        Me.BtnMax = New System.Windows.Forms.Button
        Me.BtnAbs = New System.Windows.Forms.Button
        Me.BtnExp = New System.Windows.Forms.Button
        Me.BtnPow = New System.Windows.Forms.Button
        Me.BtnMin = New System.Windows.Forms.Button
        Me.BtnLog10 = New System.Windows.Forms.Button
        Me.BtnLog = New System.Windows.Forms.Button
        Me.BtnSqrt = New System.Windows.Forms.Button
        Me.BtnDiv = New System.Windows.Forms.Button
        Me.BtnMult = New System.Windows.Forms.Button
        Me.BtnMinus = New System.Windows.Forms.Button
        Me.BtnPlus = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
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
        Me.Panel1.Controls.Add(Me.BtnCancel)
        Me.Panel1.Controls.Add(Me.BtnOK)
        Me.Panel1.Controls.Add(Me.ExprTxt)
        Me.Panel1.Controls.Add(Me.ExpLbl)
        Me.Panel1.Controls.Add(Me.BtnCheckExp)
        Me.Panel1.Controls.Add(Me.DescrText)
        Me.Panel1.Controls.Add(Me.DescrLbl)
        Me.Panel1.Controls.Add(Me.NameText)
        Me.Panel1.Controls.Add(Me.NameLbl)
        Me.Panel1.Controls.Add(Me.MaximizeBtn)
        Me.Panel1.Controls.Add(Me.MinimizeBtn)
        Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel1.Enabled = CType(resources.GetObject("Panel1.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.Panel1, resources.GetString("Panel1.Error"))
        Me.Panel1.Font = CType(resources.GetObject("Panel1.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.Panel1, CType(resources.GetObject("Panel1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.Panel1, CType(resources.GetObject("Panel1.IconPadding"), Integer))
        Me.Panel1.ImeMode = CType(resources.GetObject("Panel1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel1.Location = CType(resources.GetObject("Panel1.Location"), System.Drawing.Point)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = CType(resources.GetObject("Panel1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.TabIndex = CInt(resources.GetObject("Panel1.TabIndex"))
        Me.Panel1.Text = resources.GetString("Panel1.Text")
        Me.ToolTip.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'BtnCancel
        '
        Me.BtnCancel.AccessibleDescription = resources.GetString("BtnCancel.AccessibleDescription")
        Me.BtnCancel.AccessibleName = resources.GetString("BtnCancel.AccessibleName")
        Me.BtnCancel.Anchor = CType(resources.GetObject("BtnCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCancel.BackgroundImage = CType(resources.GetObject("BtnCancel.BackgroundImage"), System.Drawing.Image)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Dock = CType(resources.GetObject("BtnCancel.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnCancel.Enabled = CType(resources.GetObject("BtnCancel.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnCancel, resources.GetString("BtnCancel.Error"))
        Me.BtnCancel.FlatStyle = CType(resources.GetObject("BtnCancel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnCancel.Font = CType(resources.GetObject("BtnCancel.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnCancel, CType(resources.GetObject("BtnCancel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnCancel, CType(resources.GetObject("BtnCancel.IconPadding"), Integer))
        Me.BtnCancel.Image = CType(resources.GetObject("BtnCancel.Image"), System.Drawing.Image)
        Me.BtnCancel.ImageAlign = CType(resources.GetObject("BtnCancel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnCancel.ImageIndex = CType(resources.GetObject("BtnCancel.ImageIndex"), Integer)
        Me.BtnCancel.ImeMode = CType(resources.GetObject("BtnCancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnCancel.Location = CType(resources.GetObject("BtnCancel.Location"), System.Drawing.Point)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.RightToLeft = CType(resources.GetObject("BtnCancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnCancel.Size = CType(resources.GetObject("BtnCancel.Size"), System.Drawing.Size)
        Me.BtnCancel.TabIndex = CInt(resources.GetObject("BtnCancel.TabIndex"))
        Me.BtnCancel.Text = resources.GetString("BtnCancel.Text")
        Me.BtnCancel.TextAlign = CType(resources.GetObject("BtnCancel.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnCancel, resources.GetString("BtnCancel.ToolTip"))
        Me.BtnCancel.Visible = CType(resources.GetObject("BtnCancel.Visible"), Boolean)
        '
        'BtnOK
        '
        Me.BtnOK.AccessibleDescription = resources.GetString("BtnOK.AccessibleDescription")
        Me.BtnOK.AccessibleName = resources.GetString("BtnOK.AccessibleName")
        Me.BtnOK.Anchor = CType(resources.GetObject("BtnOK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.BackColor = System.Drawing.SystemColors.Control
        Me.BtnOK.BackgroundImage = CType(resources.GetObject("BtnOK.BackgroundImage"), System.Drawing.Image)
        Me.BtnOK.Dock = CType(resources.GetObject("BtnOK.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnOK.Enabled = CType(resources.GetObject("BtnOK.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnOK, resources.GetString("BtnOK.Error"))
        Me.BtnOK.FlatStyle = CType(resources.GetObject("BtnOK.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnOK.Font = CType(resources.GetObject("BtnOK.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnOK, CType(resources.GetObject("BtnOK.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnOK, CType(resources.GetObject("BtnOK.IconPadding"), Integer))
        Me.BtnOK.Image = CType(resources.GetObject("BtnOK.Image"), System.Drawing.Image)
        Me.BtnOK.ImageAlign = CType(resources.GetObject("BtnOK.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnOK.ImageIndex = CType(resources.GetObject("BtnOK.ImageIndex"), Integer)
        Me.BtnOK.ImeMode = CType(resources.GetObject("BtnOK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnOK.Location = CType(resources.GetObject("BtnOK.Location"), System.Drawing.Point)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.RightToLeft = CType(resources.GetObject("BtnOK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnOK.Size = CType(resources.GetObject("BtnOK.Size"), System.Drawing.Size)
        Me.BtnOK.TabIndex = CInt(resources.GetObject("BtnOK.TabIndex"))
        Me.BtnOK.Text = resources.GetString("BtnOK.Text")
        Me.BtnOK.TextAlign = CType(resources.GetObject("BtnOK.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnOK, resources.GetString("BtnOK.ToolTip"))
        Me.BtnOK.Visible = CType(resources.GetObject("BtnOK.Visible"), Boolean)
        '
        'ExprTxt
        '
        Me.ExprTxt.AccessibleDescription = resources.GetString("ExprTxt.AccessibleDescription")
        Me.ExprTxt.AccessibleName = resources.GetString("ExprTxt.AccessibleName")
        Me.ExprTxt.Anchor = CType(resources.GetObject("ExprTxt.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ExprTxt.AutoSize = CType(resources.GetObject("ExprTxt.AutoSize"), Boolean)
        Me.ExprTxt.BackgroundImage = CType(resources.GetObject("ExprTxt.BackgroundImage"), System.Drawing.Image)
        Me.ExprTxt.Dock = CType(resources.GetObject("ExprTxt.Dock"), System.Windows.Forms.DockStyle)
        Me.ExprTxt.Enabled = CType(resources.GetObject("ExprTxt.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.ExprTxt, resources.GetString("ExprTxt.Error"))
        Me.ExprTxt.Font = CType(resources.GetObject("ExprTxt.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.ExprTxt, CType(resources.GetObject("ExprTxt.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.ExprTxt, CType(resources.GetObject("ExprTxt.IconPadding"), Integer))
        Me.ExprTxt.ImeMode = CType(resources.GetObject("ExprTxt.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ExprTxt.Location = CType(resources.GetObject("ExprTxt.Location"), System.Drawing.Point)
        Me.ExprTxt.MaxLength = CType(resources.GetObject("ExprTxt.MaxLength"), Integer)
        Me.ExprTxt.Multiline = CType(resources.GetObject("ExprTxt.Multiline"), Boolean)
        Me.ExprTxt.Name = "ExprTxt"
        Me.ExprTxt.PasswordChar = CType(resources.GetObject("ExprTxt.PasswordChar"), Char)
        Me.ExprTxt.RightToLeft = CType(resources.GetObject("ExprTxt.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ExprTxt.ScrollBars = CType(resources.GetObject("ExprTxt.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.ExprTxt.Size = CType(resources.GetObject("ExprTxt.Size"), System.Drawing.Size)
        Me.ExprTxt.TabIndex = CInt(resources.GetObject("ExprTxt.TabIndex"))
        Me.ExprTxt.Text = resources.GetString("ExprTxt.Text")
        Me.ExprTxt.TextAlign = CType(resources.GetObject("ExprTxt.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip.SetToolTip(Me.ExprTxt, resources.GetString("ExprTxt.ToolTip"))
        Me.ExprTxt.Visible = CType(resources.GetObject("ExprTxt.Visible"), Boolean)
        Me.ExprTxt.WordWrap = CType(resources.GetObject("ExprTxt.WordWrap"), Boolean)
        '
        'ExpLbl
        '
        Me.ExpLbl.AccessibleDescription = resources.GetString("ExpLbl.AccessibleDescription")
        Me.ExpLbl.AccessibleName = resources.GetString("ExpLbl.AccessibleName")
        Me.ExpLbl.Anchor = CType(resources.GetObject("ExpLbl.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ExpLbl.AutoSize = CType(resources.GetObject("ExpLbl.AutoSize"), Boolean)
        Me.ExpLbl.BackColor = System.Drawing.Color.Transparent
        Me.ExpLbl.Dock = CType(resources.GetObject("ExpLbl.Dock"), System.Windows.Forms.DockStyle)
        Me.ExpLbl.Enabled = CType(resources.GetObject("ExpLbl.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.ExpLbl, resources.GetString("ExpLbl.Error"))
        Me.ExpLbl.Font = CType(resources.GetObject("ExpLbl.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.ExpLbl, CType(resources.GetObject("ExpLbl.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.ExpLbl, CType(resources.GetObject("ExpLbl.IconPadding"), Integer))
        Me.ExpLbl.Image = CType(resources.GetObject("ExpLbl.Image"), System.Drawing.Image)
        Me.ExpLbl.ImageAlign = CType(resources.GetObject("ExpLbl.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ExpLbl.ImageIndex = CType(resources.GetObject("ExpLbl.ImageIndex"), Integer)
        Me.ExpLbl.ImeMode = CType(resources.GetObject("ExpLbl.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ExpLbl.Location = CType(resources.GetObject("ExpLbl.Location"), System.Drawing.Point)
        Me.ExpLbl.Name = "ExpLbl"
        Me.ExpLbl.RightToLeft = CType(resources.GetObject("ExpLbl.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ExpLbl.Size = CType(resources.GetObject("ExpLbl.Size"), System.Drawing.Size)
        Me.ExpLbl.TabIndex = CInt(resources.GetObject("ExpLbl.TabIndex"))
        Me.ExpLbl.Text = resources.GetString("ExpLbl.Text")
        Me.ExpLbl.TextAlign = CType(resources.GetObject("ExpLbl.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.ExpLbl, resources.GetString("ExpLbl.ToolTip"))
        Me.ExpLbl.Visible = CType(resources.GetObject("ExpLbl.Visible"), Boolean)
        '
        'BtnCheckExp
        '
        Me.BtnCheckExp.AccessibleDescription = resources.GetString("BtnCheckExp.AccessibleDescription")
        Me.BtnCheckExp.AccessibleName = resources.GetString("BtnCheckExp.AccessibleName")
        Me.BtnCheckExp.Anchor = CType(resources.GetObject("BtnCheckExp.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnCheckExp.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCheckExp.BackgroundImage = CType(resources.GetObject("BtnCheckExp.BackgroundImage"), System.Drawing.Image)
        Me.BtnCheckExp.Dock = CType(resources.GetObject("BtnCheckExp.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnCheckExp.Enabled = CType(resources.GetObject("BtnCheckExp.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnCheckExp, resources.GetString("BtnCheckExp.Error"))
        Me.BtnCheckExp.FlatStyle = CType(resources.GetObject("BtnCheckExp.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnCheckExp.Font = CType(resources.GetObject("BtnCheckExp.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnCheckExp, CType(resources.GetObject("BtnCheckExp.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnCheckExp, CType(resources.GetObject("BtnCheckExp.IconPadding"), Integer))
        Me.BtnCheckExp.Image = CType(resources.GetObject("BtnCheckExp.Image"), System.Drawing.Image)
        Me.BtnCheckExp.ImageAlign = CType(resources.GetObject("BtnCheckExp.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnCheckExp.ImageIndex = CType(resources.GetObject("BtnCheckExp.ImageIndex"), Integer)
        Me.BtnCheckExp.ImeMode = CType(resources.GetObject("BtnCheckExp.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnCheckExp.Location = CType(resources.GetObject("BtnCheckExp.Location"), System.Drawing.Point)
        Me.BtnCheckExp.Name = "BtnCheckExp"
        Me.BtnCheckExp.RightToLeft = CType(resources.GetObject("BtnCheckExp.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnCheckExp.Size = CType(resources.GetObject("BtnCheckExp.Size"), System.Drawing.Size)
        Me.BtnCheckExp.TabIndex = CInt(resources.GetObject("BtnCheckExp.TabIndex"))
        Me.BtnCheckExp.Text = resources.GetString("BtnCheckExp.Text")
        Me.BtnCheckExp.TextAlign = CType(resources.GetObject("BtnCheckExp.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnCheckExp, resources.GetString("BtnCheckExp.ToolTip"))
        Me.BtnCheckExp.Visible = CType(resources.GetObject("BtnCheckExp.Visible"), Boolean)
        '
        'DescrText
        '
        Me.DescrText.AccessibleDescription = resources.GetString("DescrText.AccessibleDescription")
        Me.DescrText.AccessibleName = resources.GetString("DescrText.AccessibleName")
        Me.DescrText.Anchor = CType(resources.GetObject("DescrText.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DescrText.AutoSize = CType(resources.GetObject("DescrText.AutoSize"), Boolean)
        Me.DescrText.BackgroundImage = CType(resources.GetObject("DescrText.BackgroundImage"), System.Drawing.Image)
        Me.DescrText.Dock = CType(resources.GetObject("DescrText.Dock"), System.Windows.Forms.DockStyle)
        Me.DescrText.Enabled = CType(resources.GetObject("DescrText.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.DescrText, resources.GetString("DescrText.Error"))
        Me.DescrText.Font = CType(resources.GetObject("DescrText.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.DescrText, CType(resources.GetObject("DescrText.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.DescrText, CType(resources.GetObject("DescrText.IconPadding"), Integer))
        Me.DescrText.ImeMode = CType(resources.GetObject("DescrText.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DescrText.Location = CType(resources.GetObject("DescrText.Location"), System.Drawing.Point)
        Me.DescrText.MaxLength = CType(resources.GetObject("DescrText.MaxLength"), Integer)
        Me.DescrText.Multiline = CType(resources.GetObject("DescrText.Multiline"), Boolean)
        Me.DescrText.Name = "DescrText"
        Me.DescrText.PasswordChar = CType(resources.GetObject("DescrText.PasswordChar"), Char)
        Me.DescrText.RightToLeft = CType(resources.GetObject("DescrText.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DescrText.ScrollBars = CType(resources.GetObject("DescrText.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.DescrText.Size = CType(resources.GetObject("DescrText.Size"), System.Drawing.Size)
        Me.DescrText.TabIndex = CInt(resources.GetObject("DescrText.TabIndex"))
        Me.DescrText.Text = resources.GetString("DescrText.Text")
        Me.DescrText.TextAlign = CType(resources.GetObject("DescrText.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip.SetToolTip(Me.DescrText, resources.GetString("DescrText.ToolTip"))
        Me.DescrText.Visible = CType(resources.GetObject("DescrText.Visible"), Boolean)
        Me.DescrText.WordWrap = CType(resources.GetObject("DescrText.WordWrap"), Boolean)
        '
        'DescrLbl
        '
        Me.DescrLbl.AccessibleDescription = resources.GetString("DescrLbl.AccessibleDescription")
        Me.DescrLbl.AccessibleName = resources.GetString("DescrLbl.AccessibleName")
        Me.DescrLbl.Anchor = CType(resources.GetObject("DescrLbl.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DescrLbl.AutoSize = CType(resources.GetObject("DescrLbl.AutoSize"), Boolean)
        Me.DescrLbl.BackColor = System.Drawing.Color.Transparent
        Me.DescrLbl.Dock = CType(resources.GetObject("DescrLbl.Dock"), System.Windows.Forms.DockStyle)
        Me.DescrLbl.Enabled = CType(resources.GetObject("DescrLbl.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.DescrLbl, resources.GetString("DescrLbl.Error"))
        Me.DescrLbl.Font = CType(resources.GetObject("DescrLbl.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.DescrLbl, CType(resources.GetObject("DescrLbl.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.DescrLbl, CType(resources.GetObject("DescrLbl.IconPadding"), Integer))
        Me.DescrLbl.Image = CType(resources.GetObject("DescrLbl.Image"), System.Drawing.Image)
        Me.DescrLbl.ImageAlign = CType(resources.GetObject("DescrLbl.ImageAlign"), System.Drawing.ContentAlignment)
        Me.DescrLbl.ImageIndex = CType(resources.GetObject("DescrLbl.ImageIndex"), Integer)
        Me.DescrLbl.ImeMode = CType(resources.GetObject("DescrLbl.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DescrLbl.Location = CType(resources.GetObject("DescrLbl.Location"), System.Drawing.Point)
        Me.DescrLbl.Name = "DescrLbl"
        Me.DescrLbl.RightToLeft = CType(resources.GetObject("DescrLbl.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DescrLbl.Size = CType(resources.GetObject("DescrLbl.Size"), System.Drawing.Size)
        Me.DescrLbl.TabIndex = CInt(resources.GetObject("DescrLbl.TabIndex"))
        Me.DescrLbl.Text = resources.GetString("DescrLbl.Text")
        Me.DescrLbl.TextAlign = CType(resources.GetObject("DescrLbl.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.DescrLbl, resources.GetString("DescrLbl.ToolTip"))
        Me.DescrLbl.Visible = CType(resources.GetObject("DescrLbl.Visible"), Boolean)
        '
        'NameText
        '
        Me.NameText.AccessibleDescription = resources.GetString("NameText.AccessibleDescription")
        Me.NameText.AccessibleName = resources.GetString("NameText.AccessibleName")
        Me.NameText.Anchor = CType(resources.GetObject("NameText.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NameText.AutoSize = CType(resources.GetObject("NameText.AutoSize"), Boolean)
        Me.NameText.BackgroundImage = CType(resources.GetObject("NameText.BackgroundImage"), System.Drawing.Image)
        Me.NameText.Dock = CType(resources.GetObject("NameText.Dock"), System.Windows.Forms.DockStyle)
        Me.NameText.Enabled = CType(resources.GetObject("NameText.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.NameText, resources.GetString("NameText.Error"))
        Me.NameText.Font = CType(resources.GetObject("NameText.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.NameText, CType(resources.GetObject("NameText.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.NameText, CType(resources.GetObject("NameText.IconPadding"), Integer))
        Me.NameText.ImeMode = CType(resources.GetObject("NameText.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NameText.Location = CType(resources.GetObject("NameText.Location"), System.Drawing.Point)
        Me.NameText.MaxLength = CType(resources.GetObject("NameText.MaxLength"), Integer)
        Me.NameText.Multiline = CType(resources.GetObject("NameText.Multiline"), Boolean)
        Me.NameText.Name = "NameText"
        Me.NameText.PasswordChar = CType(resources.GetObject("NameText.PasswordChar"), Char)
        Me.NameText.RightToLeft = CType(resources.GetObject("NameText.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NameText.ScrollBars = CType(resources.GetObject("NameText.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.NameText.Size = CType(resources.GetObject("NameText.Size"), System.Drawing.Size)
        Me.NameText.TabIndex = CInt(resources.GetObject("NameText.TabIndex"))
        Me.NameText.Text = resources.GetString("NameText.Text")
        Me.NameText.TextAlign = CType(resources.GetObject("NameText.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip.SetToolTip(Me.NameText, resources.GetString("NameText.ToolTip"))
        Me.NameText.Visible = CType(resources.GetObject("NameText.Visible"), Boolean)
        Me.NameText.WordWrap = CType(resources.GetObject("NameText.WordWrap"), Boolean)
        '
        'NameLbl
        '
        Me.NameLbl.AccessibleDescription = resources.GetString("NameLbl.AccessibleDescription")
        Me.NameLbl.AccessibleName = resources.GetString("NameLbl.AccessibleName")
        Me.NameLbl.Anchor = CType(resources.GetObject("NameLbl.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NameLbl.AutoSize = CType(resources.GetObject("NameLbl.AutoSize"), Boolean)
        Me.NameLbl.BackColor = System.Drawing.Color.Transparent
        Me.NameLbl.Dock = CType(resources.GetObject("NameLbl.Dock"), System.Windows.Forms.DockStyle)
        Me.NameLbl.Enabled = CType(resources.GetObject("NameLbl.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.NameLbl, resources.GetString("NameLbl.Error"))
        Me.NameLbl.Font = CType(resources.GetObject("NameLbl.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.NameLbl, CType(resources.GetObject("NameLbl.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.NameLbl, CType(resources.GetObject("NameLbl.IconPadding"), Integer))
        Me.NameLbl.Image = CType(resources.GetObject("NameLbl.Image"), System.Drawing.Image)
        Me.NameLbl.ImageAlign = CType(resources.GetObject("NameLbl.ImageAlign"), System.Drawing.ContentAlignment)
        Me.NameLbl.ImageIndex = CType(resources.GetObject("NameLbl.ImageIndex"), Integer)
        Me.NameLbl.ImeMode = CType(resources.GetObject("NameLbl.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NameLbl.Location = CType(resources.GetObject("NameLbl.Location"), System.Drawing.Point)
        Me.NameLbl.Name = "NameLbl"
        Me.NameLbl.RightToLeft = CType(resources.GetObject("NameLbl.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NameLbl.Size = CType(resources.GetObject("NameLbl.Size"), System.Drawing.Size)
        Me.NameLbl.TabIndex = CInt(resources.GetObject("NameLbl.TabIndex"))
        Me.NameLbl.Text = resources.GetString("NameLbl.Text")
        Me.NameLbl.TextAlign = CType(resources.GetObject("NameLbl.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.NameLbl, resources.GetString("NameLbl.ToolTip"))
        Me.NameLbl.Visible = CType(resources.GetObject("NameLbl.Visible"), Boolean)
        '
        'MaximizeBtn
        '
        Me.MaximizeBtn.AccessibleDescription = resources.GetString("MaximizeBtn.AccessibleDescription")
        Me.MaximizeBtn.AccessibleName = resources.GetString("MaximizeBtn.AccessibleName")
        Me.MaximizeBtn.Anchor = CType(resources.GetObject("MaximizeBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MaximizeBtn.Appearance = CType(resources.GetObject("MaximizeBtn.Appearance"), System.Windows.Forms.Appearance)
        Me.MaximizeBtn.BackColor = System.Drawing.Color.Transparent
        Me.MaximizeBtn.BackgroundImage = CType(resources.GetObject("MaximizeBtn.BackgroundImage"), System.Drawing.Image)
        Me.MaximizeBtn.CheckAlign = CType(resources.GetObject("MaximizeBtn.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MaximizeBtn.Dock = CType(resources.GetObject("MaximizeBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.MaximizeBtn.Enabled = CType(resources.GetObject("MaximizeBtn.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.MaximizeBtn, resources.GetString("MaximizeBtn.Error"))
        Me.MaximizeBtn.FlatStyle = CType(resources.GetObject("MaximizeBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MaximizeBtn.Font = CType(resources.GetObject("MaximizeBtn.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.MaximizeBtn, CType(resources.GetObject("MaximizeBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.MaximizeBtn, CType(resources.GetObject("MaximizeBtn.IconPadding"), Integer))
        Me.MaximizeBtn.Image = CType(resources.GetObject("MaximizeBtn.Image"), System.Drawing.Image)
        Me.MaximizeBtn.ImageAlign = CType(resources.GetObject("MaximizeBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MaximizeBtn.ImageIndex = CType(resources.GetObject("MaximizeBtn.ImageIndex"), Integer)
        Me.MaximizeBtn.ImeMode = CType(resources.GetObject("MaximizeBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MaximizeBtn.Location = CType(resources.GetObject("MaximizeBtn.Location"), System.Drawing.Point)
        Me.MaximizeBtn.Name = "MaximizeBtn"
        Me.MaximizeBtn.RightToLeft = CType(resources.GetObject("MaximizeBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MaximizeBtn.Size = CType(resources.GetObject("MaximizeBtn.Size"), System.Drawing.Size)
        Me.MaximizeBtn.TabIndex = CInt(resources.GetObject("MaximizeBtn.TabIndex"))
        Me.MaximizeBtn.Text = resources.GetString("MaximizeBtn.Text")
        Me.MaximizeBtn.TextAlign = CType(resources.GetObject("MaximizeBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.MaximizeBtn, resources.GetString("MaximizeBtn.ToolTip"))
        Me.MaximizeBtn.Visible = CType(resources.GetObject("MaximizeBtn.Visible"), Boolean)
        '
        'MinimizeBtn
        '
        Me.MinimizeBtn.AccessibleDescription = resources.GetString("MinimizeBtn.AccessibleDescription")
        Me.MinimizeBtn.AccessibleName = resources.GetString("MinimizeBtn.AccessibleName")
        Me.MinimizeBtn.Anchor = CType(resources.GetObject("MinimizeBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MinimizeBtn.Appearance = CType(resources.GetObject("MinimizeBtn.Appearance"), System.Windows.Forms.Appearance)
        Me.MinimizeBtn.BackgroundImage = CType(resources.GetObject("MinimizeBtn.BackgroundImage"), System.Drawing.Image)
        Me.MinimizeBtn.CheckAlign = CType(resources.GetObject("MinimizeBtn.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MinimizeBtn.Dock = CType(resources.GetObject("MinimizeBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.MinimizeBtn.Enabled = CType(resources.GetObject("MinimizeBtn.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.MinimizeBtn, resources.GetString("MinimizeBtn.Error"))
        Me.MinimizeBtn.FlatStyle = CType(resources.GetObject("MinimizeBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MinimizeBtn.Font = CType(resources.GetObject("MinimizeBtn.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.MinimizeBtn, CType(resources.GetObject("MinimizeBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.MinimizeBtn, CType(resources.GetObject("MinimizeBtn.IconPadding"), Integer))
        Me.MinimizeBtn.Image = CType(resources.GetObject("MinimizeBtn.Image"), System.Drawing.Image)
        Me.MinimizeBtn.ImageAlign = CType(resources.GetObject("MinimizeBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MinimizeBtn.ImageIndex = CType(resources.GetObject("MinimizeBtn.ImageIndex"), Integer)
        Me.MinimizeBtn.ImeMode = CType(resources.GetObject("MinimizeBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MinimizeBtn.Location = CType(resources.GetObject("MinimizeBtn.Location"), System.Drawing.Point)
        Me.MinimizeBtn.Name = "MinimizeBtn"
        Me.MinimizeBtn.RightToLeft = CType(resources.GetObject("MinimizeBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MinimizeBtn.Size = CType(resources.GetObject("MinimizeBtn.Size"), System.Drawing.Size)
        Me.MinimizeBtn.TabIndex = CInt(resources.GetObject("MinimizeBtn.TabIndex"))
        Me.MinimizeBtn.Text = resources.GetString("MinimizeBtn.Text")
        Me.MinimizeBtn.TextAlign = CType(resources.GetObject("MinimizeBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.MinimizeBtn, resources.GetString("MinimizeBtn.ToolTip"))
        Me.MinimizeBtn.Visible = CType(resources.GetObject("MinimizeBtn.Visible"), Boolean)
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
        Me.Panel2.Controls.Add(Me.BtnDtoR)
        Me.Panel2.Controls.Add(Me.BtnRtoD)
        Me.Panel2.Controls.Add(Me.BtnGE)
        Me.Panel2.Controls.Add(Me.BtnEq)
        Me.Panel2.Controls.Add(Me.BtnLE)
        Me.Panel2.Controls.Add(Me.BtnAtan2)
        Me.Panel2.Controls.Add(Me.BtnAtan)
        Me.Panel2.Controls.Add(Me.BtnAcos)
        Me.Panel2.Controls.Add(Me.BtnAsin)
        Me.Panel2.Controls.Add(Me.BtnTanh)
        Me.Panel2.Controls.Add(Me.BtnCosh)
        Me.Panel2.Controls.Add(Me.BtnSinh)
        Me.Panel2.Controls.Add(Me.BtnTan)
        Me.Panel2.Controls.Add(Me.BtnCos)
        Me.Panel2.Controls.Add(Me.BtnSin)
        Me.Panel2.Controls.Add(Me.BtnCeil)
        Me.Panel2.Controls.Add(Me.BtnE)
        Me.Panel2.Controls.Add(Me.BtnFloor)
        Me.Panel2.Controls.Add(Me.BtnMod)
        Me.Panel2.Controls.Add(Me.BtnRand)
        Me.Panel2.Controls.Add(Me.BtnPi)
        Me.Panel2.Controls.Add(Me.BtnMax)
        Me.Panel2.Controls.Add(Me.BtnAbs)
        Me.Panel2.Controls.Add(Me.BtnExp)
        Me.Panel2.Controls.Add(Me.BtnPow)
        Me.Panel2.Controls.Add(Me.BtnMin)
        Me.Panel2.Controls.Add(Me.BtnLog10)
        Me.Panel2.Controls.Add(Me.BtnLog)
        Me.Panel2.Controls.Add(Me.BtnSqrt)
        Me.Panel2.Controls.Add(Me.BtnDiv)
        Me.Panel2.Controls.Add(Me.BtnMult)
        Me.Panel2.Controls.Add(Me.BtnMinus)
        Me.Panel2.Controls.Add(Me.BtnPlus)
        Me.Panel2.Controls.Add(Me.SumAllBtn)
        Me.Panel2.Dock = CType(resources.GetObject("Panel2.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel2.Enabled = CType(resources.GetObject("Panel2.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.Panel2, resources.GetString("Panel2.Error"))
        Me.Panel2.Font = CType(resources.GetObject("Panel2.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.Panel2, CType(resources.GetObject("Panel2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.Panel2, CType(resources.GetObject("Panel2.IconPadding"), Integer))
        Me.Panel2.ImeMode = CType(resources.GetObject("Panel2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel2.Location = CType(resources.GetObject("Panel2.Location"), System.Drawing.Point)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.RightToLeft = CType(resources.GetObject("Panel2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel2.Size = CType(resources.GetObject("Panel2.Size"), System.Drawing.Size)
        Me.Panel2.TabIndex = CInt(resources.GetObject("Panel2.TabIndex"))
        Me.Panel2.Text = resources.GetString("Panel2.Text")
        Me.ToolTip.SetToolTip(Me.Panel2, resources.GetString("Panel2.ToolTip"))
        Me.Panel2.Visible = CType(resources.GetObject("Panel2.Visible"), Boolean)
        '
        'SumAllBtn
        '
        Me.SumAllBtn.AccessibleDescription = resources.GetString("SumAllBtn.AccessibleDescription")
        Me.SumAllBtn.AccessibleName = resources.GetString("SumAllBtn.AccessibleName")
        Me.SumAllBtn.Anchor = CType(resources.GetObject("SumAllBtn.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.SumAllBtn.BackColor = System.Drawing.SystemColors.Control
        Me.SumAllBtn.BackgroundImage = CType(resources.GetObject("SumAllBtn.BackgroundImage"), System.Drawing.Image)
        Me.SumAllBtn.Dock = CType(resources.GetObject("SumAllBtn.Dock"), System.Windows.Forms.DockStyle)
        Me.SumAllBtn.Enabled = CType(resources.GetObject("SumAllBtn.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.SumAllBtn, resources.GetString("SumAllBtn.Error"))
        Me.SumAllBtn.FlatStyle = CType(resources.GetObject("SumAllBtn.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.SumAllBtn.Font = CType(resources.GetObject("SumAllBtn.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.SumAllBtn, CType(resources.GetObject("SumAllBtn.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.SumAllBtn, CType(resources.GetObject("SumAllBtn.IconPadding"), Integer))
        Me.SumAllBtn.Image = CType(resources.GetObject("SumAllBtn.Image"), System.Drawing.Image)
        Me.SumAllBtn.ImageAlign = CType(resources.GetObject("SumAllBtn.ImageAlign"), System.Drawing.ContentAlignment)
        Me.SumAllBtn.ImageIndex = CType(resources.GetObject("SumAllBtn.ImageIndex"), Integer)
        Me.SumAllBtn.ImeMode = CType(resources.GetObject("SumAllBtn.ImeMode"), System.Windows.Forms.ImeMode)
        Me.SumAllBtn.Location = CType(resources.GetObject("SumAllBtn.Location"), System.Drawing.Point)
        Me.SumAllBtn.Name = "SumAllBtn"
        Me.SumAllBtn.RightToLeft = CType(resources.GetObject("SumAllBtn.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SumAllBtn.Size = CType(resources.GetObject("SumAllBtn.Size"), System.Drawing.Size)
        Me.SumAllBtn.TabIndex = CInt(resources.GetObject("SumAllBtn.TabIndex"))
        Me.SumAllBtn.Text = resources.GetString("SumAllBtn.Text")
        Me.SumAllBtn.TextAlign = CType(resources.GetObject("SumAllBtn.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.SumAllBtn, resources.GetString("SumAllBtn.ToolTip"))
        Me.SumAllBtn.Visible = CType(resources.GetObject("SumAllBtn.Visible"), Boolean)
        '
        'Panel3
        '
        Me.Panel3.AccessibleDescription = resources.GetString("Panel3.AccessibleDescription")
        Me.Panel3.AccessibleName = resources.GetString("Panel3.AccessibleName")
        Me.Panel3.Anchor = CType(resources.GetObject("Panel3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Panel3.AutoScroll = CType(resources.GetObject("Panel3.AutoScroll"), Boolean)
        Me.Panel3.AutoScrollMargin = CType(resources.GetObject("Panel3.AutoScrollMargin"), System.Drawing.Size)
        Me.Panel3.AutoScrollMinSize = CType(resources.GetObject("Panel3.AutoScrollMinSize"), System.Drawing.Size)
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.BackgroundImage = CType(resources.GetObject("Panel3.BackgroundImage"), System.Drawing.Image)
        Me.Panel3.Controls.Add(Me.TreeView1)
        Me.Panel3.Dock = CType(resources.GetObject("Panel3.Dock"), System.Windows.Forms.DockStyle)
        Me.Panel3.Enabled = CType(resources.GetObject("Panel3.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.Panel3, resources.GetString("Panel3.Error"))
        Me.Panel3.Font = CType(resources.GetObject("Panel3.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.Panel3, CType(resources.GetObject("Panel3.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.Panel3, CType(resources.GetObject("Panel3.IconPadding"), Integer))
        Me.Panel3.ImeMode = CType(resources.GetObject("Panel3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Panel3.Location = CType(resources.GetObject("Panel3.Location"), System.Drawing.Point)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.RightToLeft = CType(resources.GetObject("Panel3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Panel3.Size = CType(resources.GetObject("Panel3.Size"), System.Drawing.Size)
        Me.Panel3.TabIndex = CInt(resources.GetObject("Panel3.TabIndex"))
        Me.Panel3.Text = resources.GetString("Panel3.Text")
        Me.ToolTip.SetToolTip(Me.Panel3, resources.GetString("Panel3.ToolTip"))
        Me.Panel3.Visible = CType(resources.GetObject("Panel3.Visible"), Boolean)
        '
        'TreeView1
        '
        Me.TreeView1.AccessibleDescription = resources.GetString("TreeView1.AccessibleDescription")
        Me.TreeView1.AccessibleName = resources.GetString("TreeView1.AccessibleName")
        Me.TreeView1.Anchor = CType(resources.GetObject("TreeView1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.BackgroundImage = CType(resources.GetObject("TreeView1.BackgroundImage"), System.Drawing.Image)
        Me.TreeView1.Dock = CType(resources.GetObject("TreeView1.Dock"), System.Windows.Forms.DockStyle)
        Me.TreeView1.Enabled = CType(resources.GetObject("TreeView1.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.TreeView1, resources.GetString("TreeView1.Error"))
        Me.TreeView1.Font = CType(resources.GetObject("TreeView1.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.TreeView1, CType(resources.GetObject("TreeView1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.TreeView1, CType(resources.GetObject("TreeView1.IconPadding"), Integer))
        Me.TreeView1.ImageIndex = CType(resources.GetObject("TreeView1.ImageIndex"), Integer)
        Me.TreeView1.ImeMode = CType(resources.GetObject("TreeView1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TreeView1.Indent = CType(resources.GetObject("TreeView1.Indent"), Integer)
        Me.TreeView1.ItemHeight = CType(resources.GetObject("TreeView1.ItemHeight"), Integer)
        Me.TreeView1.Location = CType(resources.GetObject("TreeView1.Location"), System.Drawing.Point)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("TreeView1.Nodes"), System.Windows.Forms.TreeNode), CType(resources.GetObject("TreeView1.Nodes1"), System.Windows.Forms.TreeNode)})
        Me.TreeView1.RightToLeft = CType(resources.GetObject("TreeView1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TreeView1.SelectedImageIndex = CType(resources.GetObject("TreeView1.SelectedImageIndex"), Integer)
        Me.TreeView1.Size = CType(resources.GetObject("TreeView1.Size"), System.Drawing.Size)
        Me.TreeView1.Sorted = True
        Me.TreeView1.TabIndex = CInt(resources.GetObject("TreeView1.TabIndex"))
        Me.TreeView1.Text = resources.GetString("TreeView1.Text")
        Me.ToolTip.SetToolTip(Me.TreeView1, resources.GetString("TreeView1.ToolTip"))
        Me.TreeView1.Visible = CType(resources.GetObject("TreeView1.Visible"), Boolean)
        '
        'ErrProvider
        '
        Me.ErrProvider.ContainerControl = Me
        Me.ErrProvider.DataMember = ""
        Me.ErrProvider.Icon = CType(resources.GetObject("ErrProvider.Icon"), System.Drawing.Icon)
        '
        'BtnDtoR
        '
        Me.BtnDtoR.AccessibleDescription = resources.GetString("BtnDtoR.AccessibleDescription")
        Me.BtnDtoR.AccessibleName = resources.GetString("BtnDtoR.AccessibleName")
        Me.BtnDtoR.Anchor = CType(resources.GetObject("BtnDtoR.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnDtoR.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDtoR.BackgroundImage = CType(resources.GetObject("BtnDtoR.BackgroundImage"), System.Drawing.Image)
        Me.BtnDtoR.Dock = CType(resources.GetObject("BtnDtoR.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnDtoR.Enabled = CType(resources.GetObject("BtnDtoR.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnDtoR, resources.GetString("BtnDtoR.Error"))
        Me.BtnDtoR.FlatStyle = CType(resources.GetObject("BtnDtoR.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnDtoR.Font = CType(resources.GetObject("BtnDtoR.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnDtoR, CType(resources.GetObject("BtnDtoR.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnDtoR, CType(resources.GetObject("BtnDtoR.IconPadding"), Integer))
        Me.BtnDtoR.Image = CType(resources.GetObject("BtnDtoR.Image"), System.Drawing.Image)
        Me.BtnDtoR.ImageAlign = CType(resources.GetObject("BtnDtoR.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnDtoR.ImageIndex = CType(resources.GetObject("BtnDtoR.ImageIndex"), Integer)
        Me.BtnDtoR.ImeMode = CType(resources.GetObject("BtnDtoR.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnDtoR.Location = CType(resources.GetObject("BtnDtoR.Location"), System.Drawing.Point)
        Me.BtnDtoR.Name = "BtnDtoR"
        Me.BtnDtoR.RightToLeft = CType(resources.GetObject("BtnDtoR.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnDtoR.Size = CType(resources.GetObject("BtnDtoR.Size"), System.Drawing.Size)
        Me.BtnDtoR.TabIndex = CInt(resources.GetObject("BtnDtoR.TabIndex"))
        Me.BtnDtoR.Text = resources.GetString("BtnDtoR.Text")
        Me.BtnDtoR.TextAlign = CType(resources.GetObject("BtnDtoR.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnDtoR, resources.GetString("BtnDtoR.ToolTip"))
        Me.BtnDtoR.Visible = CType(resources.GetObject("BtnDtoR.Visible"), Boolean)
        '
        'BtnRtoD
        '
        Me.BtnRtoD.AccessibleDescription = resources.GetString("BtnRtoD.AccessibleDescription")
        Me.BtnRtoD.AccessibleName = resources.GetString("BtnRtoD.AccessibleName")
        Me.BtnRtoD.Anchor = CType(resources.GetObject("BtnRtoD.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnRtoD.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRtoD.BackgroundImage = CType(resources.GetObject("BtnRtoD.BackgroundImage"), System.Drawing.Image)
        Me.BtnRtoD.Dock = CType(resources.GetObject("BtnRtoD.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnRtoD.Enabled = CType(resources.GetObject("BtnRtoD.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnRtoD, resources.GetString("BtnRtoD.Error"))
        Me.BtnRtoD.FlatStyle = CType(resources.GetObject("BtnRtoD.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnRtoD.Font = CType(resources.GetObject("BtnRtoD.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnRtoD, CType(resources.GetObject("BtnRtoD.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnRtoD, CType(resources.GetObject("BtnRtoD.IconPadding"), Integer))
        Me.BtnRtoD.Image = CType(resources.GetObject("BtnRtoD.Image"), System.Drawing.Image)
        Me.BtnRtoD.ImageAlign = CType(resources.GetObject("BtnRtoD.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnRtoD.ImageIndex = CType(resources.GetObject("BtnRtoD.ImageIndex"), Integer)
        Me.BtnRtoD.ImeMode = CType(resources.GetObject("BtnRtoD.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnRtoD.Location = CType(resources.GetObject("BtnRtoD.Location"), System.Drawing.Point)
        Me.BtnRtoD.Name = "BtnRtoD"
        Me.BtnRtoD.RightToLeft = CType(resources.GetObject("BtnRtoD.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnRtoD.Size = CType(resources.GetObject("BtnRtoD.Size"), System.Drawing.Size)
        Me.BtnRtoD.TabIndex = CInt(resources.GetObject("BtnRtoD.TabIndex"))
        Me.BtnRtoD.Text = resources.GetString("BtnRtoD.Text")
        Me.BtnRtoD.TextAlign = CType(resources.GetObject("BtnRtoD.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnRtoD, resources.GetString("BtnRtoD.ToolTip"))
        Me.BtnRtoD.Visible = CType(resources.GetObject("BtnRtoD.Visible"), Boolean)
        '
        'BtnGE
        '
        Me.BtnGE.AccessibleDescription = resources.GetString("BtnGE.AccessibleDescription")
        Me.BtnGE.AccessibleName = resources.GetString("BtnGE.AccessibleName")
        Me.BtnGE.Anchor = CType(resources.GetObject("BtnGE.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnGE.BackColor = System.Drawing.SystemColors.Control
        Me.BtnGE.BackgroundImage = CType(resources.GetObject("BtnGE.BackgroundImage"), System.Drawing.Image)
        Me.BtnGE.Dock = CType(resources.GetObject("BtnGE.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnGE.Enabled = CType(resources.GetObject("BtnGE.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnGE, resources.GetString("BtnGE.Error"))
        Me.BtnGE.FlatStyle = CType(resources.GetObject("BtnGE.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnGE.Font = CType(resources.GetObject("BtnGE.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnGE, CType(resources.GetObject("BtnGE.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnGE, CType(resources.GetObject("BtnGE.IconPadding"), Integer))
        Me.BtnGE.Image = CType(resources.GetObject("BtnGE.Image"), System.Drawing.Image)
        Me.BtnGE.ImageAlign = CType(resources.GetObject("BtnGE.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnGE.ImageIndex = CType(resources.GetObject("BtnGE.ImageIndex"), Integer)
        Me.BtnGE.ImeMode = CType(resources.GetObject("BtnGE.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnGE.Location = CType(resources.GetObject("BtnGE.Location"), System.Drawing.Point)
        Me.BtnGE.Name = "BtnGE"
        Me.BtnGE.RightToLeft = CType(resources.GetObject("BtnGE.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnGE.Size = CType(resources.GetObject("BtnGE.Size"), System.Drawing.Size)
        Me.BtnGE.TabIndex = CInt(resources.GetObject("BtnGE.TabIndex"))
        Me.BtnGE.Text = resources.GetString("BtnGE.Text")
        Me.BtnGE.TextAlign = CType(resources.GetObject("BtnGE.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnGE, resources.GetString("BtnGE.ToolTip"))
        Me.BtnGE.Visible = CType(resources.GetObject("BtnGE.Visible"), Boolean)
        '
        'BtnEq
        '
        Me.BtnEq.AccessibleDescription = resources.GetString("BtnEq.AccessibleDescription")
        Me.BtnEq.AccessibleName = resources.GetString("BtnEq.AccessibleName")
        Me.BtnEq.Anchor = CType(resources.GetObject("BtnEq.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnEq.BackColor = System.Drawing.SystemColors.Control
        Me.BtnEq.BackgroundImage = CType(resources.GetObject("BtnEq.BackgroundImage"), System.Drawing.Image)
        Me.BtnEq.Dock = CType(resources.GetObject("BtnEq.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnEq.Enabled = CType(resources.GetObject("BtnEq.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnEq, resources.GetString("BtnEq.Error"))
        Me.BtnEq.FlatStyle = CType(resources.GetObject("BtnEq.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnEq.Font = CType(resources.GetObject("BtnEq.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnEq, CType(resources.GetObject("BtnEq.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnEq, CType(resources.GetObject("BtnEq.IconPadding"), Integer))
        Me.BtnEq.Image = CType(resources.GetObject("BtnEq.Image"), System.Drawing.Image)
        Me.BtnEq.ImageAlign = CType(resources.GetObject("BtnEq.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnEq.ImageIndex = CType(resources.GetObject("BtnEq.ImageIndex"), Integer)
        Me.BtnEq.ImeMode = CType(resources.GetObject("BtnEq.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnEq.Location = CType(resources.GetObject("BtnEq.Location"), System.Drawing.Point)
        Me.BtnEq.Name = "BtnEq"
        Me.BtnEq.RightToLeft = CType(resources.GetObject("BtnEq.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnEq.Size = CType(resources.GetObject("BtnEq.Size"), System.Drawing.Size)
        Me.BtnEq.TabIndex = CInt(resources.GetObject("BtnEq.TabIndex"))
        Me.BtnEq.Text = resources.GetString("BtnEq.Text")
        Me.BtnEq.TextAlign = CType(resources.GetObject("BtnEq.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnEq, resources.GetString("BtnEq.ToolTip"))
        Me.BtnEq.Visible = CType(resources.GetObject("BtnEq.Visible"), Boolean)
        '
        'BtnLE
        '
        Me.BtnLE.AccessibleDescription = resources.GetString("BtnLE.AccessibleDescription")
        Me.BtnLE.AccessibleName = resources.GetString("BtnLE.AccessibleName")
        Me.BtnLE.Anchor = CType(resources.GetObject("BtnLE.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnLE.BackColor = System.Drawing.SystemColors.Control
        Me.BtnLE.BackgroundImage = CType(resources.GetObject("BtnLE.BackgroundImage"), System.Drawing.Image)
        Me.BtnLE.Dock = CType(resources.GetObject("BtnLE.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnLE.Enabled = CType(resources.GetObject("BtnLE.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnLE, resources.GetString("BtnLE.Error"))
        Me.BtnLE.FlatStyle = CType(resources.GetObject("BtnLE.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnLE.Font = CType(resources.GetObject("BtnLE.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnLE, CType(resources.GetObject("BtnLE.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnLE, CType(resources.GetObject("BtnLE.IconPadding"), Integer))
        Me.BtnLE.Image = CType(resources.GetObject("BtnLE.Image"), System.Drawing.Image)
        Me.BtnLE.ImageAlign = CType(resources.GetObject("BtnLE.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnLE.ImageIndex = CType(resources.GetObject("BtnLE.ImageIndex"), Integer)
        Me.BtnLE.ImeMode = CType(resources.GetObject("BtnLE.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnLE.Location = CType(resources.GetObject("BtnLE.Location"), System.Drawing.Point)
        Me.BtnLE.Name = "BtnLE"
        Me.BtnLE.RightToLeft = CType(resources.GetObject("BtnLE.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnLE.Size = CType(resources.GetObject("BtnLE.Size"), System.Drawing.Size)
        Me.BtnLE.TabIndex = CInt(resources.GetObject("BtnLE.TabIndex"))
        Me.BtnLE.Text = resources.GetString("BtnLE.Text")
        Me.BtnLE.TextAlign = CType(resources.GetObject("BtnLE.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnLE, resources.GetString("BtnLE.ToolTip"))
        Me.BtnLE.Visible = CType(resources.GetObject("BtnLE.Visible"), Boolean)
        '
        'BtnAtan2
        '
        Me.BtnAtan2.AccessibleDescription = resources.GetString("BtnAtan2.AccessibleDescription")
        Me.BtnAtan2.AccessibleName = resources.GetString("BtnAtan2.AccessibleName")
        Me.BtnAtan2.Anchor = CType(resources.GetObject("BtnAtan2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnAtan2.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAtan2.BackgroundImage = CType(resources.GetObject("BtnAtan2.BackgroundImage"), System.Drawing.Image)
        Me.BtnAtan2.Dock = CType(resources.GetObject("BtnAtan2.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnAtan2.Enabled = CType(resources.GetObject("BtnAtan2.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnAtan2, resources.GetString("BtnAtan2.Error"))
        Me.BtnAtan2.FlatStyle = CType(resources.GetObject("BtnAtan2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnAtan2.Font = CType(resources.GetObject("BtnAtan2.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnAtan2, CType(resources.GetObject("BtnAtan2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnAtan2, CType(resources.GetObject("BtnAtan2.IconPadding"), Integer))
        Me.BtnAtan2.Image = CType(resources.GetObject("BtnAtan2.Image"), System.Drawing.Image)
        Me.BtnAtan2.ImageAlign = CType(resources.GetObject("BtnAtan2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnAtan2.ImageIndex = CType(resources.GetObject("BtnAtan2.ImageIndex"), Integer)
        Me.BtnAtan2.ImeMode = CType(resources.GetObject("BtnAtan2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnAtan2.Location = CType(resources.GetObject("BtnAtan2.Location"), System.Drawing.Point)
        Me.BtnAtan2.Name = "BtnAtan2"
        Me.BtnAtan2.RightToLeft = CType(resources.GetObject("BtnAtan2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnAtan2.Size = CType(resources.GetObject("BtnAtan2.Size"), System.Drawing.Size)
        Me.BtnAtan2.TabIndex = CInt(resources.GetObject("BtnAtan2.TabIndex"))
        Me.BtnAtan2.Text = resources.GetString("BtnAtan2.Text")
        Me.BtnAtan2.TextAlign = CType(resources.GetObject("BtnAtan2.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnAtan2, resources.GetString("BtnAtan2.ToolTip"))
        Me.BtnAtan2.Visible = CType(resources.GetObject("BtnAtan2.Visible"), Boolean)
        '
        'BtnAtan
        '
        Me.BtnAtan.AccessibleDescription = resources.GetString("BtnAtan.AccessibleDescription")
        Me.BtnAtan.AccessibleName = resources.GetString("BtnAtan.AccessibleName")
        Me.BtnAtan.Anchor = CType(resources.GetObject("BtnAtan.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnAtan.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAtan.BackgroundImage = CType(resources.GetObject("BtnAtan.BackgroundImage"), System.Drawing.Image)
        Me.BtnAtan.Dock = CType(resources.GetObject("BtnAtan.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnAtan.Enabled = CType(resources.GetObject("BtnAtan.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnAtan, resources.GetString("BtnAtan.Error"))
        Me.BtnAtan.FlatStyle = CType(resources.GetObject("BtnAtan.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnAtan.Font = CType(resources.GetObject("BtnAtan.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnAtan, CType(resources.GetObject("BtnAtan.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnAtan, CType(resources.GetObject("BtnAtan.IconPadding"), Integer))
        Me.BtnAtan.Image = CType(resources.GetObject("BtnAtan.Image"), System.Drawing.Image)
        Me.BtnAtan.ImageAlign = CType(resources.GetObject("BtnAtan.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnAtan.ImageIndex = CType(resources.GetObject("BtnAtan.ImageIndex"), Integer)
        Me.BtnAtan.ImeMode = CType(resources.GetObject("BtnAtan.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnAtan.Location = CType(resources.GetObject("BtnAtan.Location"), System.Drawing.Point)
        Me.BtnAtan.Name = "BtnAtan"
        Me.BtnAtan.RightToLeft = CType(resources.GetObject("BtnAtan.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnAtan.Size = CType(resources.GetObject("BtnAtan.Size"), System.Drawing.Size)
        Me.BtnAtan.TabIndex = CInt(resources.GetObject("BtnAtan.TabIndex"))
        Me.BtnAtan.Text = resources.GetString("BtnAtan.Text")
        Me.BtnAtan.TextAlign = CType(resources.GetObject("BtnAtan.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnAtan, resources.GetString("BtnAtan.ToolTip"))
        Me.BtnAtan.Visible = CType(resources.GetObject("BtnAtan.Visible"), Boolean)
        '
        'BtnAcos
        '
        Me.BtnAcos.AccessibleDescription = resources.GetString("BtnAcos.AccessibleDescription")
        Me.BtnAcos.AccessibleName = resources.GetString("BtnAcos.AccessibleName")
        Me.BtnAcos.Anchor = CType(resources.GetObject("BtnAcos.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnAcos.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAcos.BackgroundImage = CType(resources.GetObject("BtnAcos.BackgroundImage"), System.Drawing.Image)
        Me.BtnAcos.Dock = CType(resources.GetObject("BtnAcos.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnAcos.Enabled = CType(resources.GetObject("BtnAcos.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnAcos, resources.GetString("BtnAcos.Error"))
        Me.BtnAcos.FlatStyle = CType(resources.GetObject("BtnAcos.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnAcos.Font = CType(resources.GetObject("BtnAcos.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnAcos, CType(resources.GetObject("BtnAcos.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnAcos, CType(resources.GetObject("BtnAcos.IconPadding"), Integer))
        Me.BtnAcos.Image = CType(resources.GetObject("BtnAcos.Image"), System.Drawing.Image)
        Me.BtnAcos.ImageAlign = CType(resources.GetObject("BtnAcos.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnAcos.ImageIndex = CType(resources.GetObject("BtnAcos.ImageIndex"), Integer)
        Me.BtnAcos.ImeMode = CType(resources.GetObject("BtnAcos.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnAcos.Location = CType(resources.GetObject("BtnAcos.Location"), System.Drawing.Point)
        Me.BtnAcos.Name = "BtnAcos"
        Me.BtnAcos.RightToLeft = CType(resources.GetObject("BtnAcos.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnAcos.Size = CType(resources.GetObject("BtnAcos.Size"), System.Drawing.Size)
        Me.BtnAcos.TabIndex = CInt(resources.GetObject("BtnAcos.TabIndex"))
        Me.BtnAcos.Text = resources.GetString("BtnAcos.Text")
        Me.BtnAcos.TextAlign = CType(resources.GetObject("BtnAcos.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnAcos, resources.GetString("BtnAcos.ToolTip"))
        Me.BtnAcos.Visible = CType(resources.GetObject("BtnAcos.Visible"), Boolean)
        '
        'BtnAsin
        '
        Me.BtnAsin.AccessibleDescription = resources.GetString("BtnAsin.AccessibleDescription")
        Me.BtnAsin.AccessibleName = resources.GetString("BtnAsin.AccessibleName")
        Me.BtnAsin.Anchor = CType(resources.GetObject("BtnAsin.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnAsin.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAsin.BackgroundImage = CType(resources.GetObject("BtnAsin.BackgroundImage"), System.Drawing.Image)
        Me.BtnAsin.Dock = CType(resources.GetObject("BtnAsin.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnAsin.Enabled = CType(resources.GetObject("BtnAsin.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnAsin, resources.GetString("BtnAsin.Error"))
        Me.BtnAsin.FlatStyle = CType(resources.GetObject("BtnAsin.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnAsin.Font = CType(resources.GetObject("BtnAsin.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnAsin, CType(resources.GetObject("BtnAsin.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnAsin, CType(resources.GetObject("BtnAsin.IconPadding"), Integer))
        Me.BtnAsin.Image = CType(resources.GetObject("BtnAsin.Image"), System.Drawing.Image)
        Me.BtnAsin.ImageAlign = CType(resources.GetObject("BtnAsin.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnAsin.ImageIndex = CType(resources.GetObject("BtnAsin.ImageIndex"), Integer)
        Me.BtnAsin.ImeMode = CType(resources.GetObject("BtnAsin.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnAsin.Location = CType(resources.GetObject("BtnAsin.Location"), System.Drawing.Point)
        Me.BtnAsin.Name = "BtnAsin"
        Me.BtnAsin.RightToLeft = CType(resources.GetObject("BtnAsin.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnAsin.Size = CType(resources.GetObject("BtnAsin.Size"), System.Drawing.Size)
        Me.BtnAsin.TabIndex = CInt(resources.GetObject("BtnAsin.TabIndex"))
        Me.BtnAsin.Text = resources.GetString("BtnAsin.Text")
        Me.BtnAsin.TextAlign = CType(resources.GetObject("BtnAsin.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnAsin, resources.GetString("BtnAsin.ToolTip"))
        Me.BtnAsin.Visible = CType(resources.GetObject("BtnAsin.Visible"), Boolean)
        '
        'BtnTanh
        '
        Me.BtnTanh.AccessibleDescription = resources.GetString("BtnTanh.AccessibleDescription")
        Me.BtnTanh.AccessibleName = resources.GetString("BtnTanh.AccessibleName")
        Me.BtnTanh.Anchor = CType(resources.GetObject("BtnTanh.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnTanh.BackColor = System.Drawing.SystemColors.Control
        Me.BtnTanh.BackgroundImage = CType(resources.GetObject("BtnTanh.BackgroundImage"), System.Drawing.Image)
        Me.BtnTanh.Dock = CType(resources.GetObject("BtnTanh.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnTanh.Enabled = CType(resources.GetObject("BtnTanh.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnTanh, resources.GetString("BtnTanh.Error"))
        Me.BtnTanh.FlatStyle = CType(resources.GetObject("BtnTanh.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnTanh.Font = CType(resources.GetObject("BtnTanh.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnTanh, CType(resources.GetObject("BtnTanh.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnTanh, CType(resources.GetObject("BtnTanh.IconPadding"), Integer))
        Me.BtnTanh.Image = CType(resources.GetObject("BtnTanh.Image"), System.Drawing.Image)
        Me.BtnTanh.ImageAlign = CType(resources.GetObject("BtnTanh.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnTanh.ImageIndex = CType(resources.GetObject("BtnTanh.ImageIndex"), Integer)
        Me.BtnTanh.ImeMode = CType(resources.GetObject("BtnTanh.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnTanh.Location = CType(resources.GetObject("BtnTanh.Location"), System.Drawing.Point)
        Me.BtnTanh.Name = "BtnTanh"
        Me.BtnTanh.RightToLeft = CType(resources.GetObject("BtnTanh.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnTanh.Size = CType(resources.GetObject("BtnTanh.Size"), System.Drawing.Size)
        Me.BtnTanh.TabIndex = CInt(resources.GetObject("BtnTanh.TabIndex"))
        Me.BtnTanh.Text = resources.GetString("BtnTanh.Text")
        Me.BtnTanh.TextAlign = CType(resources.GetObject("BtnTanh.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnTanh, resources.GetString("BtnTanh.ToolTip"))
        Me.BtnTanh.Visible = CType(resources.GetObject("BtnTanh.Visible"), Boolean)
        '
        'BtnCosh
        '
        Me.BtnCosh.AccessibleDescription = resources.GetString("BtnCosh.AccessibleDescription")
        Me.BtnCosh.AccessibleName = resources.GetString("BtnCosh.AccessibleName")
        Me.BtnCosh.Anchor = CType(resources.GetObject("BtnCosh.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnCosh.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCosh.BackgroundImage = CType(resources.GetObject("BtnCosh.BackgroundImage"), System.Drawing.Image)
        Me.BtnCosh.Dock = CType(resources.GetObject("BtnCosh.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnCosh.Enabled = CType(resources.GetObject("BtnCosh.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnCosh, resources.GetString("BtnCosh.Error"))
        Me.BtnCosh.FlatStyle = CType(resources.GetObject("BtnCosh.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnCosh.Font = CType(resources.GetObject("BtnCosh.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnCosh, CType(resources.GetObject("BtnCosh.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnCosh, CType(resources.GetObject("BtnCosh.IconPadding"), Integer))
        Me.BtnCosh.Image = CType(resources.GetObject("BtnCosh.Image"), System.Drawing.Image)
        Me.BtnCosh.ImageAlign = CType(resources.GetObject("BtnCosh.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnCosh.ImageIndex = CType(resources.GetObject("BtnCosh.ImageIndex"), Integer)
        Me.BtnCosh.ImeMode = CType(resources.GetObject("BtnCosh.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnCosh.Location = CType(resources.GetObject("BtnCosh.Location"), System.Drawing.Point)
        Me.BtnCosh.Name = "BtnCosh"
        Me.BtnCosh.RightToLeft = CType(resources.GetObject("BtnCosh.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnCosh.Size = CType(resources.GetObject("BtnCosh.Size"), System.Drawing.Size)
        Me.BtnCosh.TabIndex = CInt(resources.GetObject("BtnCosh.TabIndex"))
        Me.BtnCosh.Text = resources.GetString("BtnCosh.Text")
        Me.BtnCosh.TextAlign = CType(resources.GetObject("BtnCosh.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnCosh, resources.GetString("BtnCosh.ToolTip"))
        Me.BtnCosh.Visible = CType(resources.GetObject("BtnCosh.Visible"), Boolean)
        '
        'BtnSinh
        '
        Me.BtnSinh.AccessibleDescription = resources.GetString("BtnSinh.AccessibleDescription")
        Me.BtnSinh.AccessibleName = resources.GetString("BtnSinh.AccessibleName")
        Me.BtnSinh.Anchor = CType(resources.GetObject("BtnSinh.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnSinh.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSinh.BackgroundImage = CType(resources.GetObject("BtnSinh.BackgroundImage"), System.Drawing.Image)
        Me.BtnSinh.Dock = CType(resources.GetObject("BtnSinh.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnSinh.Enabled = CType(resources.GetObject("BtnSinh.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnSinh, resources.GetString("BtnSinh.Error"))
        Me.BtnSinh.FlatStyle = CType(resources.GetObject("BtnSinh.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnSinh.Font = CType(resources.GetObject("BtnSinh.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnSinh, CType(resources.GetObject("BtnSinh.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnSinh, CType(resources.GetObject("BtnSinh.IconPadding"), Integer))
        Me.BtnSinh.Image = CType(resources.GetObject("BtnSinh.Image"), System.Drawing.Image)
        Me.BtnSinh.ImageAlign = CType(resources.GetObject("BtnSinh.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnSinh.ImageIndex = CType(resources.GetObject("BtnSinh.ImageIndex"), Integer)
        Me.BtnSinh.ImeMode = CType(resources.GetObject("BtnSinh.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnSinh.Location = CType(resources.GetObject("BtnSinh.Location"), System.Drawing.Point)
        Me.BtnSinh.Name = "BtnSinh"
        Me.BtnSinh.RightToLeft = CType(resources.GetObject("BtnSinh.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnSinh.Size = CType(resources.GetObject("BtnSinh.Size"), System.Drawing.Size)
        Me.BtnSinh.TabIndex = CInt(resources.GetObject("BtnSinh.TabIndex"))
        Me.BtnSinh.Text = resources.GetString("BtnSinh.Text")
        Me.BtnSinh.TextAlign = CType(resources.GetObject("BtnSinh.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnSinh, resources.GetString("BtnSinh.ToolTip"))
        Me.BtnSinh.Visible = CType(resources.GetObject("BtnSinh.Visible"), Boolean)
        '
        'BtnTan
        '
        Me.BtnTan.AccessibleDescription = resources.GetString("BtnTan.AccessibleDescription")
        Me.BtnTan.AccessibleName = resources.GetString("BtnTan.AccessibleName")
        Me.BtnTan.Anchor = CType(resources.GetObject("BtnTan.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnTan.BackColor = System.Drawing.SystemColors.Control
        Me.BtnTan.BackgroundImage = CType(resources.GetObject("BtnTan.BackgroundImage"), System.Drawing.Image)
        Me.BtnTan.Dock = CType(resources.GetObject("BtnTan.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnTan.Enabled = CType(resources.GetObject("BtnTan.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnTan, resources.GetString("BtnTan.Error"))
        Me.BtnTan.FlatStyle = CType(resources.GetObject("BtnTan.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnTan.Font = CType(resources.GetObject("BtnTan.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnTan, CType(resources.GetObject("BtnTan.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnTan, CType(resources.GetObject("BtnTan.IconPadding"), Integer))
        Me.BtnTan.Image = CType(resources.GetObject("BtnTan.Image"), System.Drawing.Image)
        Me.BtnTan.ImageAlign = CType(resources.GetObject("BtnTan.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnTan.ImageIndex = CType(resources.GetObject("BtnTan.ImageIndex"), Integer)
        Me.BtnTan.ImeMode = CType(resources.GetObject("BtnTan.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnTan.Location = CType(resources.GetObject("BtnTan.Location"), System.Drawing.Point)
        Me.BtnTan.Name = "BtnTan"
        Me.BtnTan.RightToLeft = CType(resources.GetObject("BtnTan.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnTan.Size = CType(resources.GetObject("BtnTan.Size"), System.Drawing.Size)
        Me.BtnTan.TabIndex = CInt(resources.GetObject("BtnTan.TabIndex"))
        Me.BtnTan.Text = resources.GetString("BtnTan.Text")
        Me.BtnTan.TextAlign = CType(resources.GetObject("BtnTan.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnTan, resources.GetString("BtnTan.ToolTip"))
        Me.BtnTan.Visible = CType(resources.GetObject("BtnTan.Visible"), Boolean)
        '
        'BtnCos
        '
        Me.BtnCos.AccessibleDescription = resources.GetString("BtnCos.AccessibleDescription")
        Me.BtnCos.AccessibleName = resources.GetString("BtnCos.AccessibleName")
        Me.BtnCos.Anchor = CType(resources.GetObject("BtnCos.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnCos.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCos.BackgroundImage = CType(resources.GetObject("BtnCos.BackgroundImage"), System.Drawing.Image)
        Me.BtnCos.Dock = CType(resources.GetObject("BtnCos.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnCos.Enabled = CType(resources.GetObject("BtnCos.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnCos, resources.GetString("BtnCos.Error"))
        Me.BtnCos.FlatStyle = CType(resources.GetObject("BtnCos.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnCos.Font = CType(resources.GetObject("BtnCos.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnCos, CType(resources.GetObject("BtnCos.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnCos, CType(resources.GetObject("BtnCos.IconPadding"), Integer))
        Me.BtnCos.Image = CType(resources.GetObject("BtnCos.Image"), System.Drawing.Image)
        Me.BtnCos.ImageAlign = CType(resources.GetObject("BtnCos.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnCos.ImageIndex = CType(resources.GetObject("BtnCos.ImageIndex"), Integer)
        Me.BtnCos.ImeMode = CType(resources.GetObject("BtnCos.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnCos.Location = CType(resources.GetObject("BtnCos.Location"), System.Drawing.Point)
        Me.BtnCos.Name = "BtnCos"
        Me.BtnCos.RightToLeft = CType(resources.GetObject("BtnCos.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnCos.Size = CType(resources.GetObject("BtnCos.Size"), System.Drawing.Size)
        Me.BtnCos.TabIndex = CInt(resources.GetObject("BtnCos.TabIndex"))
        Me.BtnCos.Text = resources.GetString("BtnCos.Text")
        Me.BtnCos.TextAlign = CType(resources.GetObject("BtnCos.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnCos, resources.GetString("BtnCos.ToolTip"))
        Me.BtnCos.Visible = CType(resources.GetObject("BtnCos.Visible"), Boolean)
        '
        'BtnSin
        '
        Me.BtnSin.AccessibleDescription = resources.GetString("BtnSin.AccessibleDescription")
        Me.BtnSin.AccessibleName = resources.GetString("BtnSin.AccessibleName")
        Me.BtnSin.Anchor = CType(resources.GetObject("BtnSin.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnSin.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSin.BackgroundImage = CType(resources.GetObject("BtnSin.BackgroundImage"), System.Drawing.Image)
        Me.BtnSin.Dock = CType(resources.GetObject("BtnSin.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnSin.Enabled = CType(resources.GetObject("BtnSin.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnSin, resources.GetString("BtnSin.Error"))
        Me.BtnSin.FlatStyle = CType(resources.GetObject("BtnSin.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnSin.Font = CType(resources.GetObject("BtnSin.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnSin, CType(resources.GetObject("BtnSin.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnSin, CType(resources.GetObject("BtnSin.IconPadding"), Integer))
        Me.BtnSin.Image = CType(resources.GetObject("BtnSin.Image"), System.Drawing.Image)
        Me.BtnSin.ImageAlign = CType(resources.GetObject("BtnSin.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnSin.ImageIndex = CType(resources.GetObject("BtnSin.ImageIndex"), Integer)
        Me.BtnSin.ImeMode = CType(resources.GetObject("BtnSin.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnSin.Location = CType(resources.GetObject("BtnSin.Location"), System.Drawing.Point)
        Me.BtnSin.Name = "BtnSin"
        Me.BtnSin.RightToLeft = CType(resources.GetObject("BtnSin.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnSin.Size = CType(resources.GetObject("BtnSin.Size"), System.Drawing.Size)
        Me.BtnSin.TabIndex = CInt(resources.GetObject("BtnSin.TabIndex"))
        Me.BtnSin.Text = resources.GetString("BtnSin.Text")
        Me.BtnSin.TextAlign = CType(resources.GetObject("BtnSin.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnSin, resources.GetString("BtnSin.ToolTip"))
        Me.BtnSin.Visible = CType(resources.GetObject("BtnSin.Visible"), Boolean)
        '
        'BtnCeil
        '
        Me.BtnCeil.AccessibleDescription = resources.GetString("BtnCeil.AccessibleDescription")
        Me.BtnCeil.AccessibleName = resources.GetString("BtnCeil.AccessibleName")
        Me.BtnCeil.Anchor = CType(resources.GetObject("BtnCeil.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnCeil.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCeil.BackgroundImage = CType(resources.GetObject("BtnCeil.BackgroundImage"), System.Drawing.Image)
        Me.BtnCeil.Dock = CType(resources.GetObject("BtnCeil.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnCeil.Enabled = CType(resources.GetObject("BtnCeil.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnCeil, resources.GetString("BtnCeil.Error"))
        Me.BtnCeil.FlatStyle = CType(resources.GetObject("BtnCeil.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnCeil.Font = CType(resources.GetObject("BtnCeil.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnCeil, CType(resources.GetObject("BtnCeil.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnCeil, CType(resources.GetObject("BtnCeil.IconPadding"), Integer))
        Me.BtnCeil.Image = CType(resources.GetObject("BtnCeil.Image"), System.Drawing.Image)
        Me.BtnCeil.ImageAlign = CType(resources.GetObject("BtnCeil.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnCeil.ImageIndex = CType(resources.GetObject("BtnCeil.ImageIndex"), Integer)
        Me.BtnCeil.ImeMode = CType(resources.GetObject("BtnCeil.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnCeil.Location = CType(resources.GetObject("BtnCeil.Location"), System.Drawing.Point)
        Me.BtnCeil.Name = "BtnCeil"
        Me.BtnCeil.RightToLeft = CType(resources.GetObject("BtnCeil.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnCeil.Size = CType(resources.GetObject("BtnCeil.Size"), System.Drawing.Size)
        Me.BtnCeil.TabIndex = CInt(resources.GetObject("BtnCeil.TabIndex"))
        Me.BtnCeil.Text = resources.GetString("BtnCeil.Text")
        Me.BtnCeil.TextAlign = CType(resources.GetObject("BtnCeil.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnCeil, resources.GetString("BtnCeil.ToolTip"))
        Me.BtnCeil.Visible = CType(resources.GetObject("BtnCeil.Visible"), Boolean)
        '
        'BtnE
        '
        Me.BtnE.AccessibleDescription = resources.GetString("BtnE.AccessibleDescription")
        Me.BtnE.AccessibleName = resources.GetString("BtnE.AccessibleName")
        Me.BtnE.Anchor = CType(resources.GetObject("BtnE.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnE.BackColor = System.Drawing.SystemColors.Control
        Me.BtnE.BackgroundImage = CType(resources.GetObject("BtnE.BackgroundImage"), System.Drawing.Image)
        Me.BtnE.Dock = CType(resources.GetObject("BtnE.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnE.Enabled = CType(resources.GetObject("BtnE.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnE, resources.GetString("BtnE.Error"))
        Me.BtnE.FlatStyle = CType(resources.GetObject("BtnE.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnE.Font = CType(resources.GetObject("BtnE.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnE, CType(resources.GetObject("BtnE.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnE, CType(resources.GetObject("BtnE.IconPadding"), Integer))
        Me.BtnE.Image = CType(resources.GetObject("BtnE.Image"), System.Drawing.Image)
        Me.BtnE.ImageAlign = CType(resources.GetObject("BtnE.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnE.ImageIndex = CType(resources.GetObject("BtnE.ImageIndex"), Integer)
        Me.BtnE.ImeMode = CType(resources.GetObject("BtnE.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnE.Location = CType(resources.GetObject("BtnE.Location"), System.Drawing.Point)
        Me.BtnE.Name = "BtnE"
        Me.BtnE.RightToLeft = CType(resources.GetObject("BtnE.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnE.Size = CType(resources.GetObject("BtnE.Size"), System.Drawing.Size)
        Me.BtnE.TabIndex = CInt(resources.GetObject("BtnE.TabIndex"))
        Me.BtnE.Text = resources.GetString("BtnE.Text")
        Me.BtnE.TextAlign = CType(resources.GetObject("BtnE.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnE, resources.GetString("BtnE.ToolTip"))
        Me.BtnE.Visible = CType(resources.GetObject("BtnE.Visible"), Boolean)
        '
        'BtnFloor
        '
        Me.BtnFloor.AccessibleDescription = resources.GetString("BtnFloor.AccessibleDescription")
        Me.BtnFloor.AccessibleName = resources.GetString("BtnFloor.AccessibleName")
        Me.BtnFloor.Anchor = CType(resources.GetObject("BtnFloor.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnFloor.BackColor = System.Drawing.SystemColors.Control
        Me.BtnFloor.BackgroundImage = CType(resources.GetObject("BtnFloor.BackgroundImage"), System.Drawing.Image)
        Me.BtnFloor.Dock = CType(resources.GetObject("BtnFloor.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnFloor.Enabled = CType(resources.GetObject("BtnFloor.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnFloor, resources.GetString("BtnFloor.Error"))
        Me.BtnFloor.FlatStyle = CType(resources.GetObject("BtnFloor.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnFloor.Font = CType(resources.GetObject("BtnFloor.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnFloor, CType(resources.GetObject("BtnFloor.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnFloor, CType(resources.GetObject("BtnFloor.IconPadding"), Integer))
        Me.BtnFloor.Image = CType(resources.GetObject("BtnFloor.Image"), System.Drawing.Image)
        Me.BtnFloor.ImageAlign = CType(resources.GetObject("BtnFloor.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnFloor.ImageIndex = CType(resources.GetObject("BtnFloor.ImageIndex"), Integer)
        Me.BtnFloor.ImeMode = CType(resources.GetObject("BtnFloor.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnFloor.Location = CType(resources.GetObject("BtnFloor.Location"), System.Drawing.Point)
        Me.BtnFloor.Name = "BtnFloor"
        Me.BtnFloor.RightToLeft = CType(resources.GetObject("BtnFloor.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnFloor.Size = CType(resources.GetObject("BtnFloor.Size"), System.Drawing.Size)
        Me.BtnFloor.TabIndex = CInt(resources.GetObject("BtnFloor.TabIndex"))
        Me.BtnFloor.Text = resources.GetString("BtnFloor.Text")
        Me.BtnFloor.TextAlign = CType(resources.GetObject("BtnFloor.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnFloor, resources.GetString("BtnFloor.ToolTip"))
        Me.BtnFloor.Visible = CType(resources.GetObject("BtnFloor.Visible"), Boolean)
        '
        'BtnMod
        '
        Me.BtnMod.AccessibleDescription = resources.GetString("BtnMod.AccessibleDescription")
        Me.BtnMod.AccessibleName = resources.GetString("BtnMod.AccessibleName")
        Me.BtnMod.Anchor = CType(resources.GetObject("BtnMod.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnMod.BackColor = System.Drawing.SystemColors.Control
        Me.BtnMod.BackgroundImage = CType(resources.GetObject("BtnMod.BackgroundImage"), System.Drawing.Image)
        Me.BtnMod.Dock = CType(resources.GetObject("BtnMod.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnMod.Enabled = CType(resources.GetObject("BtnMod.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnMod, resources.GetString("BtnMod.Error"))
        Me.BtnMod.FlatStyle = CType(resources.GetObject("BtnMod.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnMod.Font = CType(resources.GetObject("BtnMod.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnMod, CType(resources.GetObject("BtnMod.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnMod, CType(resources.GetObject("BtnMod.IconPadding"), Integer))
        Me.BtnMod.Image = CType(resources.GetObject("BtnMod.Image"), System.Drawing.Image)
        Me.BtnMod.ImageAlign = CType(resources.GetObject("BtnMod.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnMod.ImageIndex = CType(resources.GetObject("BtnMod.ImageIndex"), Integer)
        Me.BtnMod.ImeMode = CType(resources.GetObject("BtnMod.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnMod.Location = CType(resources.GetObject("BtnMod.Location"), System.Drawing.Point)
        Me.BtnMod.Name = "BtnMod"
        Me.BtnMod.RightToLeft = CType(resources.GetObject("BtnMod.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnMod.Size = CType(resources.GetObject("BtnMod.Size"), System.Drawing.Size)
        Me.BtnMod.TabIndex = CInt(resources.GetObject("BtnMod.TabIndex"))
        Me.BtnMod.Text = resources.GetString("BtnMod.Text")
        Me.BtnMod.TextAlign = CType(resources.GetObject("BtnMod.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnMod, resources.GetString("BtnMod.ToolTip"))
        Me.BtnMod.Visible = CType(resources.GetObject("BtnMod.Visible"), Boolean)
        '
        'BtnRand
        '
        Me.BtnRand.AccessibleDescription = resources.GetString("BtnRand.AccessibleDescription")
        Me.BtnRand.AccessibleName = resources.GetString("BtnRand.AccessibleName")
        Me.BtnRand.Anchor = CType(resources.GetObject("BtnRand.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnRand.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRand.BackgroundImage = CType(resources.GetObject("BtnRand.BackgroundImage"), System.Drawing.Image)
        Me.BtnRand.Dock = CType(resources.GetObject("BtnRand.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnRand.Enabled = CType(resources.GetObject("BtnRand.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnRand, resources.GetString("BtnRand.Error"))
        Me.BtnRand.FlatStyle = CType(resources.GetObject("BtnRand.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnRand.Font = CType(resources.GetObject("BtnRand.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnRand, CType(resources.GetObject("BtnRand.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnRand, CType(resources.GetObject("BtnRand.IconPadding"), Integer))
        Me.BtnRand.Image = CType(resources.GetObject("BtnRand.Image"), System.Drawing.Image)
        Me.BtnRand.ImageAlign = CType(resources.GetObject("BtnRand.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnRand.ImageIndex = CType(resources.GetObject("BtnRand.ImageIndex"), Integer)
        Me.BtnRand.ImeMode = CType(resources.GetObject("BtnRand.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnRand.Location = CType(resources.GetObject("BtnRand.Location"), System.Drawing.Point)
        Me.BtnRand.Name = "BtnRand"
        Me.BtnRand.RightToLeft = CType(resources.GetObject("BtnRand.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnRand.Size = CType(resources.GetObject("BtnRand.Size"), System.Drawing.Size)
        Me.BtnRand.TabIndex = CInt(resources.GetObject("BtnRand.TabIndex"))
        Me.BtnRand.Text = resources.GetString("BtnRand.Text")
        Me.BtnRand.TextAlign = CType(resources.GetObject("BtnRand.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnRand, resources.GetString("BtnRand.ToolTip"))
        Me.BtnRand.Visible = CType(resources.GetObject("BtnRand.Visible"), Boolean)
        '
        'BtnPi
        '
        Me.BtnPi.AccessibleDescription = resources.GetString("BtnPi.AccessibleDescription")
        Me.BtnPi.AccessibleName = resources.GetString("BtnPi.AccessibleName")
        Me.BtnPi.Anchor = CType(resources.GetObject("BtnPi.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnPi.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPi.BackgroundImage = CType(resources.GetObject("BtnPi.BackgroundImage"), System.Drawing.Image)
        Me.BtnPi.Dock = CType(resources.GetObject("BtnPi.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnPi.Enabled = CType(resources.GetObject("BtnPi.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnPi, resources.GetString("BtnPi.Error"))
        Me.BtnPi.FlatStyle = CType(resources.GetObject("BtnPi.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnPi.Font = CType(resources.GetObject("BtnPi.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnPi, CType(resources.GetObject("BtnPi.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnPi, CType(resources.GetObject("BtnPi.IconPadding"), Integer))
        Me.BtnPi.Image = CType(resources.GetObject("BtnPi.Image"), System.Drawing.Image)
        Me.BtnPi.ImageAlign = CType(resources.GetObject("BtnPi.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnPi.ImageIndex = CType(resources.GetObject("BtnPi.ImageIndex"), Integer)
        Me.BtnPi.ImeMode = CType(resources.GetObject("BtnPi.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnPi.Location = CType(resources.GetObject("BtnPi.Location"), System.Drawing.Point)
        Me.BtnPi.Name = "BtnPi"
        Me.BtnPi.RightToLeft = CType(resources.GetObject("BtnPi.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnPi.Size = CType(resources.GetObject("BtnPi.Size"), System.Drawing.Size)
        Me.BtnPi.TabIndex = CInt(resources.GetObject("BtnPi.TabIndex"))
        Me.BtnPi.Text = resources.GetString("BtnPi.Text")
        Me.BtnPi.TextAlign = CType(resources.GetObject("BtnPi.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnPi, resources.GetString("BtnPi.ToolTip"))
        Me.BtnPi.Visible = CType(resources.GetObject("BtnPi.Visible"), Boolean)
        '
        'BtnMax
        '
        Me.BtnMax.AccessibleDescription = resources.GetString("BtnMax.AccessibleDescription")
        Me.BtnMax.AccessibleName = resources.GetString("BtnMax.AccessibleName")
        Me.BtnMax.Anchor = CType(resources.GetObject("BtnMax.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnMax.BackColor = System.Drawing.SystemColors.Control
        Me.BtnMax.BackgroundImage = CType(resources.GetObject("BtnMax.BackgroundImage"), System.Drawing.Image)
        Me.BtnMax.Dock = CType(resources.GetObject("BtnMax.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnMax.Enabled = CType(resources.GetObject("BtnMax.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnMax, resources.GetString("BtnMax.Error"))
        Me.BtnMax.FlatStyle = CType(resources.GetObject("BtnMax.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnMax.Font = CType(resources.GetObject("BtnMax.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnMax, CType(resources.GetObject("BtnMax.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnMax, CType(resources.GetObject("BtnMax.IconPadding"), Integer))
        Me.BtnMax.Image = CType(resources.GetObject("BtnMax.Image"), System.Drawing.Image)
        Me.BtnMax.ImageAlign = CType(resources.GetObject("BtnMax.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnMax.ImageIndex = CType(resources.GetObject("BtnMax.ImageIndex"), Integer)
        Me.BtnMax.ImeMode = CType(resources.GetObject("BtnMax.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnMax.Location = CType(resources.GetObject("BtnMax.Location"), System.Drawing.Point)
        Me.BtnMax.Name = "BtnMax"
        Me.BtnMax.RightToLeft = CType(resources.GetObject("BtnMax.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnMax.Size = CType(resources.GetObject("BtnMax.Size"), System.Drawing.Size)
        Me.BtnMax.TabIndex = CInt(resources.GetObject("BtnMax.TabIndex"))
        Me.BtnMax.Text = resources.GetString("BtnMax.Text")
        Me.BtnMax.TextAlign = CType(resources.GetObject("BtnMax.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnMax, resources.GetString("BtnMax.ToolTip"))
        Me.BtnMax.Visible = CType(resources.GetObject("BtnMax.Visible"), Boolean)
        '
        'BtnAbs
        '
        Me.BtnAbs.AccessibleDescription = resources.GetString("BtnAbs.AccessibleDescription")
        Me.BtnAbs.AccessibleName = resources.GetString("BtnAbs.AccessibleName")
        Me.BtnAbs.Anchor = CType(resources.GetObject("BtnAbs.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnAbs.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAbs.BackgroundImage = CType(resources.GetObject("BtnAbs.BackgroundImage"), System.Drawing.Image)
        Me.BtnAbs.Dock = CType(resources.GetObject("BtnAbs.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnAbs.Enabled = CType(resources.GetObject("BtnAbs.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnAbs, resources.GetString("BtnAbs.Error"))
        Me.BtnAbs.FlatStyle = CType(resources.GetObject("BtnAbs.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnAbs.Font = CType(resources.GetObject("BtnAbs.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnAbs, CType(resources.GetObject("BtnAbs.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnAbs, CType(resources.GetObject("BtnAbs.IconPadding"), Integer))
        Me.BtnAbs.Image = CType(resources.GetObject("BtnAbs.Image"), System.Drawing.Image)
        Me.BtnAbs.ImageAlign = CType(resources.GetObject("BtnAbs.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnAbs.ImageIndex = CType(resources.GetObject("BtnAbs.ImageIndex"), Integer)
        Me.BtnAbs.ImeMode = CType(resources.GetObject("BtnAbs.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnAbs.Location = CType(resources.GetObject("BtnAbs.Location"), System.Drawing.Point)
        Me.BtnAbs.Name = "BtnAbs"
        Me.BtnAbs.RightToLeft = CType(resources.GetObject("BtnAbs.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnAbs.Size = CType(resources.GetObject("BtnAbs.Size"), System.Drawing.Size)
        Me.BtnAbs.TabIndex = CInt(resources.GetObject("BtnAbs.TabIndex"))
        Me.BtnAbs.Text = resources.GetString("BtnAbs.Text")
        Me.BtnAbs.TextAlign = CType(resources.GetObject("BtnAbs.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnAbs, resources.GetString("BtnAbs.ToolTip"))
        Me.BtnAbs.Visible = CType(resources.GetObject("BtnAbs.Visible"), Boolean)
        '
        'BtnExp
        '
        Me.BtnExp.AccessibleDescription = resources.GetString("BtnExp.AccessibleDescription")
        Me.BtnExp.AccessibleName = resources.GetString("BtnExp.AccessibleName")
        Me.BtnExp.Anchor = CType(resources.GetObject("BtnExp.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnExp.BackColor = System.Drawing.SystemColors.Control
        Me.BtnExp.BackgroundImage = CType(resources.GetObject("BtnExp.BackgroundImage"), System.Drawing.Image)
        Me.BtnExp.Dock = CType(resources.GetObject("BtnExp.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnExp.Enabled = CType(resources.GetObject("BtnExp.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnExp, resources.GetString("BtnExp.Error"))
        Me.BtnExp.FlatStyle = CType(resources.GetObject("BtnExp.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnExp.Font = CType(resources.GetObject("BtnExp.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnExp, CType(resources.GetObject("BtnExp.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnExp, CType(resources.GetObject("BtnExp.IconPadding"), Integer))
        Me.BtnExp.Image = CType(resources.GetObject("BtnExp.Image"), System.Drawing.Image)
        Me.BtnExp.ImageAlign = CType(resources.GetObject("BtnExp.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnExp.ImageIndex = CType(resources.GetObject("BtnExp.ImageIndex"), Integer)
        Me.BtnExp.ImeMode = CType(resources.GetObject("BtnExp.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnExp.Location = CType(resources.GetObject("BtnExp.Location"), System.Drawing.Point)
        Me.BtnExp.Name = "BtnExp"
        Me.BtnExp.RightToLeft = CType(resources.GetObject("BtnExp.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnExp.Size = CType(resources.GetObject("BtnExp.Size"), System.Drawing.Size)
        Me.BtnExp.TabIndex = CInt(resources.GetObject("BtnExp.TabIndex"))
        Me.BtnExp.Text = resources.GetString("BtnExp.Text")
        Me.BtnExp.TextAlign = CType(resources.GetObject("BtnExp.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnExp, resources.GetString("BtnExp.ToolTip"))
        Me.BtnExp.Visible = CType(resources.GetObject("BtnExp.Visible"), Boolean)
        '
        'BtnPow
        '
        Me.BtnPow.AccessibleDescription = resources.GetString("BtnPow.AccessibleDescription")
        Me.BtnPow.AccessibleName = resources.GetString("BtnPow.AccessibleName")
        Me.BtnPow.Anchor = CType(resources.GetObject("BtnPow.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnPow.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPow.BackgroundImage = CType(resources.GetObject("BtnPow.BackgroundImage"), System.Drawing.Image)
        Me.BtnPow.Dock = CType(resources.GetObject("BtnPow.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnPow.Enabled = CType(resources.GetObject("BtnPow.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnPow, resources.GetString("BtnPow.Error"))
        Me.BtnPow.FlatStyle = CType(resources.GetObject("BtnPow.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnPow.Font = CType(resources.GetObject("BtnPow.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnPow, CType(resources.GetObject("BtnPow.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnPow, CType(resources.GetObject("BtnPow.IconPadding"), Integer))
        Me.BtnPow.Image = CType(resources.GetObject("BtnPow.Image"), System.Drawing.Image)
        Me.BtnPow.ImageAlign = CType(resources.GetObject("BtnPow.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnPow.ImageIndex = CType(resources.GetObject("BtnPow.ImageIndex"), Integer)
        Me.BtnPow.ImeMode = CType(resources.GetObject("BtnPow.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnPow.Location = CType(resources.GetObject("BtnPow.Location"), System.Drawing.Point)
        Me.BtnPow.Name = "BtnPow"
        Me.BtnPow.RightToLeft = CType(resources.GetObject("BtnPow.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnPow.Size = CType(resources.GetObject("BtnPow.Size"), System.Drawing.Size)
        Me.BtnPow.TabIndex = CInt(resources.GetObject("BtnPow.TabIndex"))
        Me.BtnPow.Text = resources.GetString("BtnPow.Text")
        Me.BtnPow.TextAlign = CType(resources.GetObject("BtnPow.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnPow, resources.GetString("BtnPow.ToolTip"))
        Me.BtnPow.Visible = CType(resources.GetObject("BtnPow.Visible"), Boolean)
        '
        'BtnMin
        '
        Me.BtnMin.AccessibleDescription = resources.GetString("BtnMin.AccessibleDescription")
        Me.BtnMin.AccessibleName = resources.GetString("BtnMin.AccessibleName")
        Me.BtnMin.Anchor = CType(resources.GetObject("BtnMin.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnMin.BackColor = System.Drawing.SystemColors.Control
        Me.BtnMin.BackgroundImage = CType(resources.GetObject("BtnMin.BackgroundImage"), System.Drawing.Image)
        Me.BtnMin.Dock = CType(resources.GetObject("BtnMin.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnMin.Enabled = CType(resources.GetObject("BtnMin.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnMin, resources.GetString("BtnMin.Error"))
        Me.BtnMin.FlatStyle = CType(resources.GetObject("BtnMin.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnMin.Font = CType(resources.GetObject("BtnMin.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnMin, CType(resources.GetObject("BtnMin.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnMin, CType(resources.GetObject("BtnMin.IconPadding"), Integer))
        Me.BtnMin.Image = CType(resources.GetObject("BtnMin.Image"), System.Drawing.Image)
        Me.BtnMin.ImageAlign = CType(resources.GetObject("BtnMin.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnMin.ImageIndex = CType(resources.GetObject("BtnMin.ImageIndex"), Integer)
        Me.BtnMin.ImeMode = CType(resources.GetObject("BtnMin.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnMin.Location = CType(resources.GetObject("BtnMin.Location"), System.Drawing.Point)
        Me.BtnMin.Name = "BtnMin"
        Me.BtnMin.RightToLeft = CType(resources.GetObject("BtnMin.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnMin.Size = CType(resources.GetObject("BtnMin.Size"), System.Drawing.Size)
        Me.BtnMin.TabIndex = CInt(resources.GetObject("BtnMin.TabIndex"))
        Me.BtnMin.Text = resources.GetString("BtnMin.Text")
        Me.BtnMin.TextAlign = CType(resources.GetObject("BtnMin.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnMin, resources.GetString("BtnMin.ToolTip"))
        Me.BtnMin.Visible = CType(resources.GetObject("BtnMin.Visible"), Boolean)
        '
        'BtnLog10
        '
        Me.BtnLog10.AccessibleDescription = resources.GetString("BtnLog10.AccessibleDescription")
        Me.BtnLog10.AccessibleName = resources.GetString("BtnLog10.AccessibleName")
        Me.BtnLog10.Anchor = CType(resources.GetObject("BtnLog10.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnLog10.BackColor = System.Drawing.SystemColors.Control
        Me.BtnLog10.BackgroundImage = CType(resources.GetObject("BtnLog10.BackgroundImage"), System.Drawing.Image)
        Me.BtnLog10.Dock = CType(resources.GetObject("BtnLog10.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnLog10.Enabled = CType(resources.GetObject("BtnLog10.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnLog10, resources.GetString("BtnLog10.Error"))
        Me.BtnLog10.FlatStyle = CType(resources.GetObject("BtnLog10.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnLog10.Font = CType(resources.GetObject("BtnLog10.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnLog10, CType(resources.GetObject("BtnLog10.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnLog10, CType(resources.GetObject("BtnLog10.IconPadding"), Integer))
        Me.BtnLog10.Image = CType(resources.GetObject("BtnLog10.Image"), System.Drawing.Image)
        Me.BtnLog10.ImageAlign = CType(resources.GetObject("BtnLog10.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnLog10.ImageIndex = CType(resources.GetObject("BtnLog10.ImageIndex"), Integer)
        Me.BtnLog10.ImeMode = CType(resources.GetObject("BtnLog10.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnLog10.Location = CType(resources.GetObject("BtnLog10.Location"), System.Drawing.Point)
        Me.BtnLog10.Name = "BtnLog10"
        Me.BtnLog10.RightToLeft = CType(resources.GetObject("BtnLog10.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnLog10.Size = CType(resources.GetObject("BtnLog10.Size"), System.Drawing.Size)
        Me.BtnLog10.TabIndex = CInt(resources.GetObject("BtnLog10.TabIndex"))
        Me.BtnLog10.Text = resources.GetString("BtnLog10.Text")
        Me.BtnLog10.TextAlign = CType(resources.GetObject("BtnLog10.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnLog10, resources.GetString("BtnLog10.ToolTip"))
        Me.BtnLog10.Visible = CType(resources.GetObject("BtnLog10.Visible"), Boolean)
        '
        'BtnLog
        '
        Me.BtnLog.AccessibleDescription = resources.GetString("BtnLog.AccessibleDescription")
        Me.BtnLog.AccessibleName = resources.GetString("BtnLog.AccessibleName")
        Me.BtnLog.Anchor = CType(resources.GetObject("BtnLog.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnLog.BackColor = System.Drawing.SystemColors.Control
        Me.BtnLog.BackgroundImage = CType(resources.GetObject("BtnLog.BackgroundImage"), System.Drawing.Image)
        Me.BtnLog.Dock = CType(resources.GetObject("BtnLog.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnLog.Enabled = CType(resources.GetObject("BtnLog.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnLog, resources.GetString("BtnLog.Error"))
        Me.BtnLog.FlatStyle = CType(resources.GetObject("BtnLog.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnLog.Font = CType(resources.GetObject("BtnLog.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnLog, CType(resources.GetObject("BtnLog.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnLog, CType(resources.GetObject("BtnLog.IconPadding"), Integer))
        Me.BtnLog.Image = CType(resources.GetObject("BtnLog.Image"), System.Drawing.Image)
        Me.BtnLog.ImageAlign = CType(resources.GetObject("BtnLog.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnLog.ImageIndex = CType(resources.GetObject("BtnLog.ImageIndex"), Integer)
        Me.BtnLog.ImeMode = CType(resources.GetObject("BtnLog.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnLog.Location = CType(resources.GetObject("BtnLog.Location"), System.Drawing.Point)
        Me.BtnLog.Name = "BtnLog"
        Me.BtnLog.RightToLeft = CType(resources.GetObject("BtnLog.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnLog.Size = CType(resources.GetObject("BtnLog.Size"), System.Drawing.Size)
        Me.BtnLog.TabIndex = CInt(resources.GetObject("BtnLog.TabIndex"))
        Me.BtnLog.Text = resources.GetString("BtnLog.Text")
        Me.BtnLog.TextAlign = CType(resources.GetObject("BtnLog.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnLog, resources.GetString("BtnLog.ToolTip"))
        Me.BtnLog.Visible = CType(resources.GetObject("BtnLog.Visible"), Boolean)
        '
        'BtnSqrt
        '
        Me.BtnSqrt.AccessibleDescription = resources.GetString("BtnSqrt.AccessibleDescription")
        Me.BtnSqrt.AccessibleName = resources.GetString("BtnSqrt.AccessibleName")
        Me.BtnSqrt.Anchor = CType(resources.GetObject("BtnSqrt.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnSqrt.BackColor = System.Drawing.SystemColors.Control
        Me.BtnSqrt.BackgroundImage = CType(resources.GetObject("BtnSqrt.BackgroundImage"), System.Drawing.Image)
        Me.BtnSqrt.Dock = CType(resources.GetObject("BtnSqrt.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnSqrt.Enabled = CType(resources.GetObject("BtnSqrt.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnSqrt, resources.GetString("BtnSqrt.Error"))
        Me.BtnSqrt.FlatStyle = CType(resources.GetObject("BtnSqrt.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnSqrt.Font = CType(resources.GetObject("BtnSqrt.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnSqrt, CType(resources.GetObject("BtnSqrt.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnSqrt, CType(resources.GetObject("BtnSqrt.IconPadding"), Integer))
        Me.BtnSqrt.Image = CType(resources.GetObject("BtnSqrt.Image"), System.Drawing.Image)
        Me.BtnSqrt.ImageAlign = CType(resources.GetObject("BtnSqrt.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnSqrt.ImageIndex = CType(resources.GetObject("BtnSqrt.ImageIndex"), Integer)
        Me.BtnSqrt.ImeMode = CType(resources.GetObject("BtnSqrt.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnSqrt.Location = CType(resources.GetObject("BtnSqrt.Location"), System.Drawing.Point)
        Me.BtnSqrt.Name = "BtnSqrt"
        Me.BtnSqrt.RightToLeft = CType(resources.GetObject("BtnSqrt.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnSqrt.Size = CType(resources.GetObject("BtnSqrt.Size"), System.Drawing.Size)
        Me.BtnSqrt.TabIndex = CInt(resources.GetObject("BtnSqrt.TabIndex"))
        Me.BtnSqrt.Text = resources.GetString("BtnSqrt.Text")
        Me.BtnSqrt.TextAlign = CType(resources.GetObject("BtnSqrt.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnSqrt, resources.GetString("BtnSqrt.ToolTip"))
        Me.BtnSqrt.Visible = CType(resources.GetObject("BtnSqrt.Visible"), Boolean)
        '
        'BtnDiv
        '
        Me.BtnDiv.AccessibleDescription = resources.GetString("BtnDiv.AccessibleDescription")
        Me.BtnDiv.AccessibleName = resources.GetString("BtnDiv.AccessibleName")
        Me.BtnDiv.Anchor = CType(resources.GetObject("BtnDiv.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnDiv.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDiv.BackgroundImage = CType(resources.GetObject("BtnDiv.BackgroundImage"), System.Drawing.Image)
        Me.BtnDiv.Dock = CType(resources.GetObject("BtnDiv.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnDiv.Enabled = CType(resources.GetObject("BtnDiv.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnDiv, resources.GetString("BtnDiv.Error"))
        Me.BtnDiv.FlatStyle = CType(resources.GetObject("BtnDiv.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnDiv.Font = CType(resources.GetObject("BtnDiv.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnDiv, CType(resources.GetObject("BtnDiv.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnDiv, CType(resources.GetObject("BtnDiv.IconPadding"), Integer))
        Me.BtnDiv.Image = CType(resources.GetObject("BtnDiv.Image"), System.Drawing.Image)
        Me.BtnDiv.ImageAlign = CType(resources.GetObject("BtnDiv.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnDiv.ImageIndex = CType(resources.GetObject("BtnDiv.ImageIndex"), Integer)
        Me.BtnDiv.ImeMode = CType(resources.GetObject("BtnDiv.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnDiv.Location = CType(resources.GetObject("BtnDiv.Location"), System.Drawing.Point)
        Me.BtnDiv.Name = "BtnDiv"
        Me.BtnDiv.RightToLeft = CType(resources.GetObject("BtnDiv.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnDiv.Size = CType(resources.GetObject("BtnDiv.Size"), System.Drawing.Size)
        Me.BtnDiv.TabIndex = CInt(resources.GetObject("BtnDiv.TabIndex"))
        Me.BtnDiv.Text = resources.GetString("BtnDiv.Text")
        Me.BtnDiv.TextAlign = CType(resources.GetObject("BtnDiv.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnDiv, resources.GetString("BtnDiv.ToolTip"))
        Me.BtnDiv.Visible = CType(resources.GetObject("BtnDiv.Visible"), Boolean)
        '
        'BtnMult
        '
        Me.BtnMult.AccessibleDescription = resources.GetString("BtnMult.AccessibleDescription")
        Me.BtnMult.AccessibleName = resources.GetString("BtnMult.AccessibleName")
        Me.BtnMult.Anchor = CType(resources.GetObject("BtnMult.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnMult.BackColor = System.Drawing.SystemColors.Control
        Me.BtnMult.BackgroundImage = CType(resources.GetObject("BtnMult.BackgroundImage"), System.Drawing.Image)
        Me.BtnMult.Dock = CType(resources.GetObject("BtnMult.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnMult.Enabled = CType(resources.GetObject("BtnMult.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnMult, resources.GetString("BtnMult.Error"))
        Me.BtnMult.FlatStyle = CType(resources.GetObject("BtnMult.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnMult.Font = CType(resources.GetObject("BtnMult.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnMult, CType(resources.GetObject("BtnMult.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnMult, CType(resources.GetObject("BtnMult.IconPadding"), Integer))
        Me.BtnMult.Image = CType(resources.GetObject("BtnMult.Image"), System.Drawing.Image)
        Me.BtnMult.ImageAlign = CType(resources.GetObject("BtnMult.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnMult.ImageIndex = CType(resources.GetObject("BtnMult.ImageIndex"), Integer)
        Me.BtnMult.ImeMode = CType(resources.GetObject("BtnMult.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnMult.Location = CType(resources.GetObject("BtnMult.Location"), System.Drawing.Point)
        Me.BtnMult.Name = "BtnMult"
        Me.BtnMult.RightToLeft = CType(resources.GetObject("BtnMult.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnMult.Size = CType(resources.GetObject("BtnMult.Size"), System.Drawing.Size)
        Me.BtnMult.TabIndex = CInt(resources.GetObject("BtnMult.TabIndex"))
        Me.BtnMult.Text = resources.GetString("BtnMult.Text")
        Me.BtnMult.TextAlign = CType(resources.GetObject("BtnMult.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnMult, resources.GetString("BtnMult.ToolTip"))
        Me.BtnMult.Visible = CType(resources.GetObject("BtnMult.Visible"), Boolean)
        '
        'BtnMinus
        '
        Me.BtnMinus.AccessibleDescription = resources.GetString("BtnMinus.AccessibleDescription")
        Me.BtnMinus.AccessibleName = resources.GetString("BtnMinus.AccessibleName")
        Me.BtnMinus.Anchor = CType(resources.GetObject("BtnMinus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnMinus.BackColor = System.Drawing.SystemColors.Control
        Me.BtnMinus.BackgroundImage = CType(resources.GetObject("BtnMinus.BackgroundImage"), System.Drawing.Image)
        Me.BtnMinus.Dock = CType(resources.GetObject("BtnMinus.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnMinus.Enabled = CType(resources.GetObject("BtnMinus.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnMinus, resources.GetString("BtnMinus.Error"))
        Me.BtnMinus.FlatStyle = CType(resources.GetObject("BtnMinus.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnMinus.Font = CType(resources.GetObject("BtnMinus.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnMinus, CType(resources.GetObject("BtnMinus.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnMinus, CType(resources.GetObject("BtnMinus.IconPadding"), Integer))
        Me.BtnMinus.Image = CType(resources.GetObject("BtnMinus.Image"), System.Drawing.Image)
        Me.BtnMinus.ImageAlign = CType(resources.GetObject("BtnMinus.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnMinus.ImageIndex = CType(resources.GetObject("BtnMinus.ImageIndex"), Integer)
        Me.BtnMinus.ImeMode = CType(resources.GetObject("BtnMinus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnMinus.Location = CType(resources.GetObject("BtnMinus.Location"), System.Drawing.Point)
        Me.BtnMinus.Name = "BtnMinus"
        Me.BtnMinus.RightToLeft = CType(resources.GetObject("BtnMinus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnMinus.Size = CType(resources.GetObject("BtnMinus.Size"), System.Drawing.Size)
        Me.BtnMinus.TabIndex = CInt(resources.GetObject("BtnMinus.TabIndex"))
        Me.BtnMinus.Text = resources.GetString("BtnMinus.Text")
        Me.BtnMinus.TextAlign = CType(resources.GetObject("BtnMinus.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnMinus, resources.GetString("BtnMinus.ToolTip"))
        Me.BtnMinus.Visible = CType(resources.GetObject("BtnMinus.Visible"), Boolean)
        '
        'BtnPlus
        '
        Me.BtnPlus.AccessibleDescription = resources.GetString("BtnPlus.AccessibleDescription")
        Me.BtnPlus.AccessibleName = resources.GetString("BtnPlus.AccessibleName")
        Me.BtnPlus.Anchor = CType(resources.GetObject("BtnPlus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BtnPlus.BackColor = System.Drawing.SystemColors.Control
        Me.BtnPlus.BackgroundImage = CType(resources.GetObject("BtnPlus.BackgroundImage"), System.Drawing.Image)
        Me.BtnPlus.Dock = CType(resources.GetObject("BtnPlus.Dock"), System.Windows.Forms.DockStyle)
        Me.BtnPlus.Enabled = CType(resources.GetObject("BtnPlus.Enabled"), Boolean)
        Me.ErrProvider.SetError(Me.BtnPlus, resources.GetString("BtnPlus.Error"))
        Me.BtnPlus.FlatStyle = CType(resources.GetObject("BtnPlus.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BtnPlus.Font = CType(resources.GetObject("BtnPlus.Font"), System.Drawing.Font)
        Me.ErrProvider.SetIconAlignment(Me.BtnPlus, CType(resources.GetObject("BtnPlus.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.ErrProvider.SetIconPadding(Me.BtnPlus, CType(resources.GetObject("BtnPlus.IconPadding"), Integer))
        Me.BtnPlus.Image = CType(resources.GetObject("BtnPlus.Image"), System.Drawing.Image)
        Me.BtnPlus.ImageAlign = CType(resources.GetObject("BtnPlus.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BtnPlus.ImageIndex = CType(resources.GetObject("BtnPlus.ImageIndex"), Integer)
        Me.BtnPlus.ImeMode = CType(resources.GetObject("BtnPlus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BtnPlus.Location = CType(resources.GetObject("BtnPlus.Location"), System.Drawing.Point)
        Me.BtnPlus.Name = "BtnPlus"
        Me.BtnPlus.RightToLeft = CType(resources.GetObject("BtnPlus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BtnPlus.Size = CType(resources.GetObject("BtnPlus.Size"), System.Drawing.Size)
        Me.BtnPlus.TabIndex = CInt(resources.GetObject("BtnPlus.TabIndex"))
        Me.BtnPlus.Text = resources.GetString("BtnPlus.Text")
        Me.BtnPlus.TextAlign = CType(resources.GetObject("BtnPlus.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.BtnPlus, resources.GetString("BtnPlus.ToolTip"))
        Me.BtnPlus.Visible = CType(resources.GetObject("BtnPlus.Visible"), Boolean)
        '
        'ConstraintForm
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
        Me.Controls.Add(Me.Panel3)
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
        Me.Name = "ConstraintForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
