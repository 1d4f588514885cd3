<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents QualaVanLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblVersion As System.Windows.Forms.Label
    Friend WithEvents LblEngineVersion As System.Windows.Forms.Label
    Friend WithEvents QualaVanLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutForm))
        Me.BtnOK = New System.Windows.Forms.Button
        Me.QualaVanLogo = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LblVersion = New System.Windows.Forms.Label
        Me.LblEngineVersion = New System.Windows.Forms.Label
        Me.QualaVanLink = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BtnOK
        '
        Me.BtnOK.BackColor = System.Drawing.Color.Transparent
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnOK.Location = New System.Drawing.Point(160, 376)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.TabIndex = 34
        Me.BtnOK.Text = "OK"
        '
        'QualaVanLogo
        '
        Me.QualaVanLogo.BackColor = System.Drawing.Color.Transparent
        Me.QualaVanLogo.Image = CType(resources.GetObject("QualaVanLogo.Image"), System.Drawing.Image)
        Me.QualaVanLogo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.QualaVanLogo.Location = New System.Drawing.Point(72, 8)
        Me.QualaVanLogo.Name = "QualaVanLogo"
        Me.QualaVanLogo.Size = New System.Drawing.Size(248, 208)
        Me.QualaVanLogo.TabIndex = 33
        Me.QualaVanLogo.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(40, 304)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 16)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Copyright 2006  by QualaVan Systems, Inc."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(40, 328)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(320, 16)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Portions copyright 2004 by SolvoTro Technologies, L.P."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblVersion
        '
        Me.LblVersion.Location = New System.Drawing.Point(40, 224)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(320, 16)
        Me.LblVersion.TabIndex = 36
        Me.LblVersion.Text = "Version "
        Me.LblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblEngineVersion
        '
        Me.LblEngineVersion.Location = New System.Drawing.Point(40, 248)
        Me.LblEngineVersion.Name = "LblEngineVersion"
        Me.LblEngineVersion.Size = New System.Drawing.Size(320, 16)
        Me.LblEngineVersion.TabIndex = 37
        Me.LblEngineVersion.Text = "Engine Version "
        Me.LblEngineVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'QualaVanLink
        '
        Me.QualaVanLink.BackColor = System.Drawing.Color.Transparent
        Me.QualaVanLink.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.QualaVanLink.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.QualaVanLink.LinkArea = New System.Windows.Forms.LinkArea(11, 15)
        Me.QualaVanLink.Location = New System.Drawing.Point(40, 272)
        Me.QualaVanLink.Name = "QualaVanLink"
        Me.QualaVanLink.Size = New System.Drawing.Size(320, 16)
        Me.QualaVanLink.TabIndex = 38
        Me.QualaVanLink.TabStop = True
        Me.QualaVanLink.Text = "Visit us at www.QualaVan.com"
        Me.QualaVanLink.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 344)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(376, 16)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Portions Copyright © ComponentOne, LLC 1991-2002. All Rights Reserved."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AboutForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(390, 403)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.QualaVanLink)
        Me.Controls.Add(Me.LblEngineVersion)
        Me.Controls.Add(Me.LblVersion)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.QualaVanLogo)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.Text = "AboutForm"
        Me.ResumeLayout(False)

    End Sub

End Class
