Partial Class AdvancedOptimizationForm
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

    Friend WithEvents ComboProb As System.Windows.Forms.ComboBox
    Friend WithEvents LblProb As System.Windows.Forms.Label
    Friend WithEvents IZone As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents LblIZone As System.Windows.Forms.Label
    Friend WithEvents RadioRankSelect As System.Windows.Forms.RadioButton
    Friend WithEvents NumMaxReps As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblAddReps As System.Windows.Forms.Label
    Friend WithEvents RadioReplications As System.Windows.Forms.RadioButton
    Friend WithEvents RadioNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblRepRun As System.Windows.Forms.Label
    Friend WithEvents NumRepSolutions As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblRepBest As System.Windows.Forms.Label
    Friend WithEvents LblRSBest As System.Windows.Forms.Label
    Friend WithEvents NumRSSolCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblRSRun As System.Windows.Forms.Label
    Friend WithEvents NumRSReps As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblRSReps As System.Windows.Forms.Label
    Friend WithEvents BtnRunAdv As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComboProb = New System.Windows.Forms.ComboBox
        Me.LblProb = New System.Windows.Forms.Label
        Me.IZone = New C1.Win.C1Input.C1NumericEdit
        Me.LblIZone = New System.Windows.Forms.Label
        Me.RadioRankSelect = New System.Windows.Forms.RadioButton
        Me.NumMaxReps = New System.Windows.Forms.NumericUpDown
        Me.LblAddReps = New System.Windows.Forms.Label
        Me.RadioReplications = New System.Windows.Forms.RadioButton
        Me.RadioNone = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblRepRun = New System.Windows.Forms.Label
        Me.NumRepSolutions = New System.Windows.Forms.NumericUpDown
        Me.LblRepBest = New System.Windows.Forms.Label
        Me.LblRSBest = New System.Windows.Forms.Label
        Me.NumRSSolCount = New System.Windows.Forms.NumericUpDown
        Me.LblRSRun = New System.Windows.Forms.Label
        Me.NumRSReps = New System.Windows.Forms.NumericUpDown
        Me.LblRSReps = New System.Windows.Forms.Label
        Me.BtnRunAdv = New System.Windows.Forms.Button

        CType(Me.IZone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumMaxReps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumRepSolutions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumRSSolCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumRSReps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboProb
        '
        Me.ComboProb.AllowDrop = True
        Me.ComboProb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboProb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboProb.ItemHeight = 13
        Me.ComboProb.Items.AddRange(New Object() {"80%", "90%", "95%", "98%", "99%", "99.9%"})
        Me.ComboProb.Location = New System.Drawing.Point(280, 232)
        Me.ComboProb.Name = "ComboProb"
        Me.ComboProb.Size = New System.Drawing.Size(64, 21)
        Me.ComboProb.TabIndex = 9
        '
        'LblProb
        '
        Me.LblProb.BackColor = System.Drawing.Color.Transparent
        Me.LblProb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProb.Location = New System.Drawing.Point(200, 232)
        Me.LblProb.Name = "LblProb"
        Me.LblProb.Size = New System.Drawing.Size(72, 16)
        Me.LblProb.TabIndex = 45
        Me.LblProb.Text = "Probability"
        Me.LblProb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IZone
        '
        Me.IZone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IZone.Location = New System.Drawing.Point(128, 232)
        Me.IZone.Name = "IZone"
        Me.IZone.Size = New System.Drawing.Size(64, 20)
        Me.IZone.TabIndex = 8
        Me.IZone.Tag = Nothing
        Me.IZone.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IZone.VisibleButtons = CType(0, C1.Win.C1Input.DropDownControlButtonFlags)
        '
        'LblIZone
        '
        Me.LblIZone.BackColor = System.Drawing.Color.Transparent
        Me.LblIZone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblIZone.Location = New System.Drawing.Point(32, 232)
        Me.LblIZone.Name = "LblIZone"
        Me.LblIZone.Size = New System.Drawing.Size(96, 16)
        Me.LblIZone.TabIndex = 43
        Me.LblIZone.Text = "Indifference Zone"
        Me.LblIZone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RadioRankSelect
        '
        Me.RadioRankSelect.BackColor = System.Drawing.Color.Transparent
        Me.RadioRankSelect.Location = New System.Drawing.Point(8, 168)
        Me.RadioRankSelect.Name = "RadioRankSelect"
        Me.RadioRankSelect.Size = New System.Drawing.Size(160, 24)
        Me.RadioRankSelect.TabIndex = 5
        Me.RadioRankSelect.Text = "Run Rank and Select"
        Me.RadioRankSelect.UseVisualStyleBackColor = False
        '
        'NumMaxReps
        '
        Me.NumMaxReps.Location = New System.Drawing.Point(56, 120)
        Me.NumMaxReps.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumMaxReps.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumMaxReps.Name = "NumMaxReps"
        Me.NumMaxReps.Size = New System.Drawing.Size(48, 21)
        Me.NumMaxReps.TabIndex = 3
        Me.NumMaxReps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumMaxReps.ThousandsSeparator = True
        Me.NumMaxReps.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'LblAddReps
        '
        Me.LblAddReps.BackColor = System.Drawing.Color.Transparent
        Me.LblAddReps.Location = New System.Drawing.Point(104, 120)
        Me.LblAddReps.Name = "LblAddReps"
        Me.LblAddReps.Size = New System.Drawing.Size(152, 16)
        Me.LblAddReps.TabIndex = 40
        Me.LblAddReps.Text = "additional replications on the"
        '
        'RadioReplications
        '
        Me.RadioReplications.BackColor = System.Drawing.Color.Transparent
        Me.RadioReplications.Location = New System.Drawing.Point(8, 88)
        Me.RadioReplications.Name = "RadioReplications"
        Me.RadioReplications.Size = New System.Drawing.Size(160, 24)
        Me.RadioReplications.TabIndex = 2
        Me.RadioReplications.Text = "Run more replications"
        Me.RadioReplications.UseVisualStyleBackColor = False
        '
        'RadioNone
        '
        Me.RadioNone.BackColor = System.Drawing.Color.Transparent
        Me.RadioNone.Checked = True
        Me.RadioNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioNone.Location = New System.Drawing.Point(8, 40)
        Me.RadioNone.Name = "RadioNone"
        Me.RadioNone.Size = New System.Drawing.Size(160, 24)
        Me.RadioNone.TabIndex = 1
        Me.RadioNone.TabStop = True
        Me.RadioNone.Text = "No Advanced Optimization"
        Me.RadioNone.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 24)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "Refine Solutions"
        '
        'LblRepRun
        '
        Me.LblRepRun.AccessibleDescription = ""
        Me.LblRepRun.BackColor = System.Drawing.Color.Transparent
        Me.LblRepRun.Location = New System.Drawing.Point(24, 120)
        Me.LblRepRun.Name = "LblRepRun"
        Me.LblRepRun.Size = New System.Drawing.Size(32, 16)
        Me.LblRepRun.TabIndex = 50
        Me.LblRepRun.Text = "Run"
        '
        'NumRepSolutions
        '
        Me.NumRepSolutions.Location = New System.Drawing.Point(248, 120)
        Me.NumRepSolutions.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumRepSolutions.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumRepSolutions.Name = "NumRepSolutions"
        Me.NumRepSolutions.Size = New System.Drawing.Size(48, 21)
        Me.NumRepSolutions.TabIndex = 4
        Me.NumRepSolutions.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumRepSolutions.ThousandsSeparator = True
        Me.NumRepSolutions.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'LblRepBest
        '
        Me.LblRepBest.BackColor = System.Drawing.Color.Transparent
        Me.LblRepBest.Location = New System.Drawing.Point(304, 120)
        Me.LblRepBest.Name = "LblRepBest"
        Me.LblRepBest.Size = New System.Drawing.Size(100, 16)
        Me.LblRepBest.TabIndex = 52
        Me.LblRepBest.Text = "best solutions."
        '
        'LblRSBest
        '
        Me.LblRSBest.BackColor = System.Drawing.Color.Transparent
        Me.LblRSBest.Location = New System.Drawing.Point(336, 200)
        Me.LblRSBest.Name = "LblRSBest"
        Me.LblRSBest.Size = New System.Drawing.Size(93, 16)
        Me.LblRSBest.TabIndex = 57
        Me.LblRSBest.Text = "best solutions."
        '
        'NumRSSolCount
        '
        Me.NumRSSolCount.Location = New System.Drawing.Point(288, 200)
        Me.NumRSSolCount.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumRSSolCount.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumRSSolCount.Name = "NumRSSolCount"
        Me.NumRSSolCount.Size = New System.Drawing.Size(45, 21)
        Me.NumRSSolCount.TabIndex = 7
        Me.NumRSSolCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumRSSolCount.ThousandsSeparator = True
        Me.NumRSSolCount.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'LblRSRun
        '
        Me.LblRSRun.AccessibleDescription = ""
        Me.LblRSRun.BackColor = System.Drawing.Color.Transparent
        Me.LblRSRun.Location = New System.Drawing.Point(32, 200)
        Me.LblRSRun.Name = "LblRSRun"
        Me.LblRSRun.Size = New System.Drawing.Size(104, 16)
        Me.LblRSRun.TabIndex = 55
        Me.LblRSRun.Text = "Run a maximum of "
        '
        'NumRSReps
        '
        Me.NumRSReps.Location = New System.Drawing.Point(136, 200)
        Me.NumRSReps.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumRSReps.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumRSReps.Name = "NumRSReps"
        Me.NumRSReps.Size = New System.Drawing.Size(45, 21)
        Me.NumRSReps.TabIndex = 6
        Me.NumRSReps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumRSReps.ThousandsSeparator = True
        Me.NumRSReps.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'LblRSReps
        '
        Me.LblRSReps.BackColor = System.Drawing.Color.Transparent
        Me.LblRSReps.Location = New System.Drawing.Point(184, 200)
        Me.LblRSReps.Name = "LblRSReps"
        Me.LblRSReps.Size = New System.Drawing.Size(104, 16)
        Me.LblRSReps.TabIndex = 53
        Me.LblRSReps.Text = " replications on the"
        '
        'BtnRunAdv
        '
        Me.BtnRunAdv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnRunAdv.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRunAdv.Location = New System.Drawing.Point(136, 288)
        Me.BtnRunAdv.Name = "BtnRunAdv"
        Me.BtnRunAdv.Size = New System.Drawing.Size(104, 32)
        Me.BtnRunAdv.TabIndex = 10
        Me.BtnRunAdv.Text = "Refine Solutions"
        Me.BtnRunAdv.UseVisualStyleBackColor = False
        '
        'AdvancedOptimizationForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(450, 500)
        Me.Controls.Add(Me.BtnRunAdv)
        Me.Controls.Add(Me.LblRSBest)
        Me.Controls.Add(Me.NumRSSolCount)
        Me.Controls.Add(Me.LblRSRun)
        Me.Controls.Add(Me.NumRSReps)
        Me.Controls.Add(Me.LblRSReps)
        Me.Controls.Add(Me.LblRepBest)
        Me.Controls.Add(Me.NumRepSolutions)
        Me.Controls.Add(Me.LblRepRun)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboProb)
        Me.Controls.Add(Me.LblProb)
        Me.Controls.Add(Me.IZone)
        Me.Controls.Add(Me.LblIZone)
        Me.Controls.Add(Me.RadioRankSelect)
        Me.Controls.Add(Me.NumMaxReps)
        Me.Controls.Add(Me.LblAddReps)
        Me.Controls.Add(Me.RadioReplications)
        Me.Controls.Add(Me.RadioNone)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "AdvancedOptimizationForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AdvancedOptimizationForm"
        CType(Me.IZone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumMaxReps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumRepSolutions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumRSSolCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumRSReps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
