Partial Public Class ArenaSelectArrayElementForm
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

    Friend WithEvents LblDim1 As System.Windows.Forms.Label
    Friend WithEvents LblDim2 As System.Windows.Forms.Label
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents NumDim1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumDim2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents LblPrompt As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LblName = New System.Windows.Forms.Label
        Me.NumDim1 = New System.Windows.Forms.NumericUpDown
        Me.NumDim2 = New System.Windows.Forms.NumericUpDown
        Me.LblDim1 = New System.Windows.Forms.Label
        Me.LblDim2 = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.LblPrompt = New System.Windows.Forms.Label
        CType(Me.NumDim1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumDim2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblName
        '
        Me.LblName.BackColor = System.Drawing.Color.Transparent
        Me.LblName.Location = New System.Drawing.Point(16, 16)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(216, 16)
        Me.LblName.TabIndex = 0
        Me.LblName.Text = "Array name"
        Me.LblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NumDim1
        '
        Me.NumDim1.Location = New System.Drawing.Point(24, 112)
        Me.NumDim1.Name = "NumDim1"
        Me.NumDim1.Size = New System.Drawing.Size(72, 20)
        Me.NumDim1.TabIndex = 1
        Me.NumDim1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumDim2
        '
        Me.NumDim2.Location = New System.Drawing.Point(152, 112)
        Me.NumDim2.Name = "NumDim2"
        Me.NumDim2.Size = New System.Drawing.Size(72, 20)
        Me.NumDim2.TabIndex = 2
        Me.NumDim2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblDim1
        '
        Me.LblDim1.BackColor = System.Drawing.Color.Transparent
        Me.LblDim1.Location = New System.Drawing.Point(24, 88)
        Me.LblDim1.Name = "LblDim1"
        Me.LblDim1.Size = New System.Drawing.Size(72, 16)
        Me.LblDim1.TabIndex = 3
        Me.LblDim1.Text = "Row"
        '
        'LblDim2
        '
        Me.LblDim2.BackColor = System.Drawing.Color.Transparent
        Me.LblDim2.Location = New System.Drawing.Point(152, 88)
        Me.LblDim2.Name = "LblDim2"
        Me.LblDim2.Size = New System.Drawing.Size(72, 16)
        Me.LblDim2.TabIndex = 4
        Me.LblDim2.Text = "Column"
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(144, 160)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.TabIndex = 6
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.BackColor = System.Drawing.SystemColors.Control
        Me.BtnOK.Location = New System.Drawing.Point(32, 160)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.TabIndex = 5
        Me.BtnOK.Text = "OK"
        '
        'LblPrompt
        '
        Me.LblPrompt.Location = New System.Drawing.Point(8, 40)
        Me.LblPrompt.Name = "LblPrompt"
        Me.LblPrompt.Size = New System.Drawing.Size(240, 40)
        Me.LblPrompt.TabIndex = 7
        Me.LblPrompt.Text = "Specify the array element to add as a control:"
        Me.LblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ArenaSelectArrayElementForm
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(256, 191)
        Me.Controls.Add(Me.LblPrompt)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.LblDim2)
        Me.Controls.Add(Me.LblDim1)
        Me.Controls.Add(Me.NumDim2)
        Me.Controls.Add(Me.NumDim1)
        Me.Controls.Add(Me.LblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ArenaSelectArrayElementForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Control From Array"
        CType(Me.NumDim1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumDim2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
