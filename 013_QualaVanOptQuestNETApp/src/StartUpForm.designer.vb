<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartUpForm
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

    Friend WithEvents QualaVanLogo As System.Windows.Forms.PictureBox
    Friend WithEvents QualaVanLink As System.Windows.Forms.LinkLabel
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents NewButton As System.Windows.Forms.Button
    Friend WithEvents GroupRecent As System.Windows.Forms.GroupBox
    Friend WithEvents LinkFile4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkFile3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkFile2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkFile1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StartUpForm))
        Me.QualaVanLogo = New System.Windows.Forms.PictureBox
        Me.QualaVanLink = New System.Windows.Forms.LinkLabel
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.NewButton = New System.Windows.Forms.Button
        Me.GroupRecent = New System.Windows.Forms.GroupBox
        Me.LinkFile4 = New System.Windows.Forms.LinkLabel
        Me.LinkFile3 = New System.Windows.Forms.LinkLabel
        Me.LinkFile2 = New System.Windows.Forms.LinkLabel
        Me.LinkFile1 = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupRecent.SuspendLayout()
        Me.SuspendLayout()
        '
        'QualaVanLogo
        '
        Me.QualaVanLogo.BackColor = System.Drawing.Color.Transparent
        Me.QualaVanLogo.Image = CType(resources.GetObject("QualaVanLogo.Image"), System.Drawing.Image)
        Me.QualaVanLogo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.QualaVanLogo.Location = New System.Drawing.Point(96, 16)
        Me.QualaVanLogo.Name = "QualaVanLogo"
        Me.QualaVanLogo.Size = New System.Drawing.Size(230, 200)
        Me.QualaVanLogo.TabIndex = 21
        Me.QualaVanLogo.TabStop = False
        '
        'QualaVanLink
        '
        Me.QualaVanLink.BackColor = System.Drawing.Color.Transparent
        Me.QualaVanLink.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.QualaVanLink.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.QualaVanLink.LinkArea = New System.Windows.Forms.LinkArea(11, 15)
        Me.QualaVanLink.Location = New System.Drawing.Point(96, 240)
        Me.QualaVanLink.Name = "QualaVanLink"
        Me.QualaVanLink.Size = New System.Drawing.Size(248, 23)
        Me.QualaVanLink.TabIndex = 3
        Me.QualaVanLink.TabStop = True
        Me.QualaVanLink.Text = "Visit us at www.QualaVan.example"
        Me.QualaVanLink.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnBrowse
        '
        Me.BtnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.BtnBrowse.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.BtnBrowse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnBrowse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnBrowse.Location = New System.Drawing.Point(32, 432)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.Size = New System.Drawing.Size(120, 40)
        Me.BtnBrowse.TabIndex = 0
        Me.BtnBrowse.Text = "Browse..."
        '
        'NewButton
        '
        Me.NewButton.BackColor = System.Drawing.SystemColors.Control
        Me.NewButton.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.NewButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.NewButton.Location = New System.Drawing.Point(320, 432)
        Me.NewButton.Name = "NewButton"
        Me.NewButton.Size = New System.Drawing.Size(120, 40)
        Me.NewButton.TabIndex = 1
        Me.NewButton.Text = "New Optimization"
        '
        'GroupRecent
        '
        Me.GroupRecent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupRecent.BackColor = System.Drawing.Color.Transparent
        Me.GroupRecent.Controls.Add(Me.LinkFile4)
        Me.GroupRecent.Controls.Add(Me.LinkFile3)
        Me.GroupRecent.Controls.Add(Me.LinkFile2)
        Me.GroupRecent.Controls.Add(Me.LinkFile1)
        Me.GroupRecent.Location = New System.Drawing.Point(8, 280)
        Me.GroupRecent.Name = "GroupRecent"
        Me.GroupRecent.Size = New System.Drawing.Size(440, 136)
        Me.GroupRecent.TabIndex = 2
        Me.GroupRecent.TabStop = False
        Me.GroupRecent.Text = "Recent Optimizations"
        '
        'LinkFile4
        '
        Me.LinkFile4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkFile4.BackColor = System.Drawing.Color.Transparent
        Me.LinkFile4.Location = New System.Drawing.Point(12, 106)
        Me.LinkFile4.Name = "LinkFile4"
        Me.LinkFile4.Size = New System.Drawing.Size(416, 16)
        Me.LinkFile4.TabIndex = 3
        Me.LinkFile4.TabStop = True
        Me.LinkFile4.Text = "Recent File 4"
        '
        'LinkFile3
        '
        Me.LinkFile3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkFile3.BackColor = System.Drawing.Color.Transparent
        Me.LinkFile3.Location = New System.Drawing.Point(12, 82)
        Me.LinkFile3.Name = "LinkFile3"
        Me.LinkFile3.Size = New System.Drawing.Size(416, 16)
        Me.LinkFile3.TabIndex = 2
        Me.LinkFile3.TabStop = True
        Me.LinkFile3.Text = "Recent File 3"
        '
        'LinkFile2
        '
        Me.LinkFile2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkFile2.BackColor = System.Drawing.Color.Transparent
        Me.LinkFile2.Location = New System.Drawing.Point(12, 58)
        Me.LinkFile2.Name = "LinkFile2"
        Me.LinkFile2.Size = New System.Drawing.Size(416, 16)
        Me.LinkFile2.TabIndex = 1
        Me.LinkFile2.TabStop = True
        Me.LinkFile2.Text = "Recent File 2"
        '
        'LinkFile1
        '
        Me.LinkFile1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkFile1.BackColor = System.Drawing.Color.Transparent
        Me.LinkFile1.Location = New System.Drawing.Point(12, 34)
        Me.LinkFile1.Name = "LinkFile1"
        Me.LinkFile1.Size = New System.Drawing.Size(416, 16)
        Me.LinkFile1.TabIndex = 0
        Me.LinkFile1.TabStop = True
        Me.LinkFile1.Text = "Recent File 1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(248, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 32)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "You do not have a license for OptQuest for Arena."
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(248, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 96)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "In training/evaluation mode, OptQuest for Arena has full functionality for optimi" & _
            "zing training-size simulation models.  An OptQuest for Arena license must be pre" & _
            "sent to use this software with large, commercial-size models."
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(248, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 64)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Information about an OptQuest for Arena license may be obtained from your local r" & _
            "epresentative, or Fabrikam Inc. at (555) 010-0199."
        Me.Label3.Visible = False
        '
        'StartUpForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(452, 504)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupRecent)
        Me.Controls.Add(Me.NewButton)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Controls.Add(Me.QualaVanLogo)
        Me.Controls.Add(Me.QualaVanLink)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "StartUpForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "StartUpForm"
        Me.GroupRecent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
