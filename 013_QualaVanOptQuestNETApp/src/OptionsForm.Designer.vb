Partial Public Class OptionsForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupPrecision As System.Windows.Forms.GroupBox
    Friend WithEvents NumCIPct As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumMaxReps As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumMinReps As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumFixedReps As System.Windows.Forms.NumericUpDown
    Friend WithEvents LBLCIPct As System.Windows.Forms.Label
    Friend WithEvents LblMaxReps As System.Windows.Forms.Label
    Friend WithEvents LblMinReps As System.Windows.Forms.Label
    Friend WithEvents RadioVaryReps As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFixedReps As System.Windows.Forms.RadioButton
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents TextSolutionsFile As System.Windows.Forms.TextBox
    Friend WithEvents LblLogFile As System.Windows.Forms.Label
    Friend WithEvents GroupTolerance As System.Windows.Forms.GroupBox
    Friend WithEvents NumTolerance As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents LblTolerance As System.Windows.Forms.Label
    Friend WithEvents LblToleranceDescr As System.Windows.Forms.Label
    Friend WithEvents GroupStopOpts As System.Windows.Forms.GroupBox
    Friend WithEvents NumIterations As System.Windows.Forms.NumericUpDown
    Friend WithEvents ChkAutomaticStop As System.Windows.Forms.CheckBox
    Friend WithEvents ChkManualStop As System.Windows.Forms.CheckBox
    Friend WithEvents ChkNumIterations As System.Windows.Forms.CheckBox
    Friend WithEvents BtnOptimize As System.Windows.Forms.Button
    Friend WithEvents ChkSuggestedSols As System.Windows.Forms.CheckBox
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrProvider = New System.Windows.Forms.ErrorProvider
        Me.GroupPrecision = New System.Windows.Forms.GroupBox
        Me.NumCIPct = New System.Windows.Forms.NumericUpDown
        Me.NumMaxReps = New System.Windows.Forms.NumericUpDown
        Me.NumMinReps = New System.Windows.Forms.NumericUpDown
        Me.NumFixedReps = New System.Windows.Forms.NumericUpDown
        Me.LBLCIPct = New System.Windows.Forms.Label
        Me.LblMaxReps = New System.Windows.Forms.Label
        Me.LblMinReps = New System.Windows.Forms.Label
        Me.RadioVaryReps = New System.Windows.Forms.RadioButton
        Me.RadioFixedReps = New System.Windows.Forms.RadioButton
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.TextSolutionsFile = New System.Windows.Forms.TextBox
        Me.LblLogFile = New System.Windows.Forms.Label
        Me.GroupTolerance = New System.Windows.Forms.GroupBox
        Me.NumTolerance = New C1.Win.C1Input.C1NumericEdit
        Me.LblTolerance = New System.Windows.Forms.Label
        Me.LblToleranceDescr = New System.Windows.Forms.Label
        Me.GroupStopOpts = New System.Windows.Forms.GroupBox
        Me.ChkSuggestedSols = New System.Windows.Forms.CheckBox
        Me.NumIterations = New System.Windows.Forms.NumericUpDown
        Me.ChkAutomaticStop = New System.Windows.Forms.CheckBox
        Me.ChkManualStop = New System.Windows.Forms.CheckBox
        Me.ChkNumIterations = New System.Windows.Forms.CheckBox
        Me.BtnOptimize = New System.Windows.Forms.Button
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.GroupPrecision.SuspendLayout()
        CType(Me.NumCIPct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumMaxReps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumMinReps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumFixedReps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupTolerance.SuspendLayout()
        CType(Me.NumTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupStopOpts.SuspendLayout()
        CType(Me.NumIterations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrProvider
        '
        Me.ErrProvider.ContainerControl = Me
        '
        'GroupPrecision
        '
        Me.GroupPrecision.BackColor = System.Drawing.Color.Transparent
        Me.GroupPrecision.Controls.Add(Me.NumCIPct)
        Me.GroupPrecision.Controls.Add(Me.NumMaxReps)
        Me.GroupPrecision.Controls.Add(Me.NumMinReps)
        Me.GroupPrecision.Controls.Add(Me.NumFixedReps)
        Me.GroupPrecision.Controls.Add(Me.LBLCIPct)
        Me.GroupPrecision.Controls.Add(Me.LblMaxReps)
        Me.GroupPrecision.Controls.Add(Me.LblMinReps)
        Me.GroupPrecision.Controls.Add(Me.RadioVaryReps)
        Me.GroupPrecision.Controls.Add(Me.RadioFixedReps)
        Me.GroupPrecision.Location = New System.Drawing.Point(13, 264)
        Me.GroupPrecision.Name = "GroupPrecision"
        Me.GroupPrecision.Size = New System.Drawing.Size(432, 160)
        Me.GroupPrecision.TabIndex = 19
        Me.GroupPrecision.TabStop = False
        Me.GroupPrecision.Text = "Replications per Simulation"
        '
        'NumCIPct
        '
        Me.NumCIPct.Location = New System.Drawing.Point(288, 128)
        Me.NumCIPct.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumCIPct.Name = "NumCIPct"
        Me.NumCIPct.Size = New System.Drawing.Size(60, 21)
        Me.NumCIPct.TabIndex = 22
        Me.NumCIPct.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumCIPct.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'NumMaxReps
        '
        Me.NumMaxReps.Location = New System.Drawing.Point(172, 104)
        Me.NumMaxReps.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumMaxReps.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumMaxReps.Name = "NumMaxReps"
        Me.NumMaxReps.Size = New System.Drawing.Size(60, 21)
        Me.NumMaxReps.TabIndex = 21
        Me.NumMaxReps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumMaxReps.ThousandsSeparator = True
        Me.NumMaxReps.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'NumMinReps
        '
        Me.NumMinReps.Location = New System.Drawing.Point(172, 72)
        Me.NumMinReps.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumMinReps.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumMinReps.Name = "NumMinReps"
        Me.NumMinReps.Size = New System.Drawing.Size(60, 21)
        Me.NumMinReps.TabIndex = 20
        Me.NumMinReps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumMinReps.ThousandsSeparator = True
        Me.NumMinReps.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'NumFixedReps
        '
        Me.NumFixedReps.Location = New System.Drawing.Point(224, 24)
        Me.NumFixedReps.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumFixedReps.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumFixedReps.Name = "NumFixedReps"
        Me.NumFixedReps.Size = New System.Drawing.Size(64, 21)
        Me.NumFixedReps.TabIndex = 19
        Me.NumFixedReps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumFixedReps.ThousandsSeparator = True
        Me.NumFixedReps.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'LBLCIPct
        '
        Me.LBLCIPct.Location = New System.Drawing.Point(56, 128)
        Me.LBLCIPct.Name = "LBLCIPct"
        Me.LBLCIPct.Size = New System.Drawing.Size(232, 23)
        Me.LBLCIPct.TabIndex = 14
        Me.LBLCIPct.Text = "Percent of mean for a 95% confidence level"
        Me.LBLCIPct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblMaxReps
        '
        Me.LblMaxReps.Location = New System.Drawing.Point(56, 104)
        Me.LblMaxReps.Name = "LblMaxReps"
        Me.LblMaxReps.Size = New System.Drawing.Size(120, 23)
        Me.LblMaxReps.TabIndex = 8
        Me.LblMaxReps.Text = "Maximum Replications"
        Me.LblMaxReps.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblMinReps
        '
        Me.LblMinReps.Location = New System.Drawing.Point(56, 72)
        Me.LblMinReps.Name = "LblMinReps"
        Me.LblMinReps.Size = New System.Drawing.Size(120, 23)
        Me.LblMinReps.TabIndex = 6
        Me.LblMinReps.Text = "Minimum Replications"
        Me.LblMinReps.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadioVaryReps
        '
        Me.RadioVaryReps.Location = New System.Drawing.Point(32, 48)
        Me.RadioVaryReps.Name = "RadioVaryReps"
        Me.RadioVaryReps.Size = New System.Drawing.Size(216, 24)
        Me.RadioVaryReps.TabIndex = 4
        Me.RadioVaryReps.Text = "Vary the number of replications"
        '
        'RadioFixedReps
        '
        Me.RadioFixedReps.Checked = True
        Me.RadioFixedReps.Location = New System.Drawing.Point(32, 24)
        Me.RadioFixedReps.Name = "RadioFixedReps"
        Me.RadioFixedReps.Size = New System.Drawing.Size(216, 24)
        Me.RadioFixedReps.TabIndex = 3
        Me.RadioFixedReps.TabStop = True
        Me.RadioFixedReps.Text = "Use a fixed number of replications"
        '
        'BtnBrowse
        '
        Me.BtnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.BtnBrowse.Location = New System.Drawing.Point(352, 432)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.TabIndex = 18
        Me.BtnBrowse.Text = "Browse..."
        '
        'TextSolutionsFile
        '
        Me.TextSolutionsFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextSolutionsFile.Location = New System.Drawing.Point(112, 432)
        Me.TextSolutionsFile.Name = "TextSolutionsFile"
        Me.TextSolutionsFile.Size = New System.Drawing.Size(216, 21)
        Me.TextSolutionsFile.TabIndex = 17
        Me.TextSolutionsFile.Text = ""
        '
        'LblLogFile
        '
        Me.LblLogFile.BackColor = System.Drawing.Color.Transparent
        Me.LblLogFile.Location = New System.Drawing.Point(24, 432)
        Me.LblLogFile.Name = "LblLogFile"
        Me.LblLogFile.Size = New System.Drawing.Size(72, 16)
        Me.LblLogFile.TabIndex = 16
        Me.LblLogFile.Text = "Solutions Log"
        Me.LblLogFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupTolerance
        '
        Me.GroupTolerance.BackColor = System.Drawing.Color.Transparent
        Me.GroupTolerance.Controls.Add(Me.NumTolerance)
        Me.GroupTolerance.Controls.Add(Me.LblTolerance)
        Me.GroupTolerance.Controls.Add(Me.LblToleranceDescr)
        Me.GroupTolerance.Location = New System.Drawing.Point(13, 176)
        Me.GroupTolerance.Name = "GroupTolerance"
        Me.GroupTolerance.Size = New System.Drawing.Size(432, 80)
        Me.GroupTolerance.TabIndex = 15
        Me.GroupTolerance.TabStop = False
        Me.GroupTolerance.Text = "Tolerance"
        '
        'NumTolerance
        '
        Me.NumTolerance.DataType = GetType(Double)
        Me.NumTolerance.FormatType = C1.Win.C1Input.FormatTypeEnum.GeneralNumber
        Me.NumTolerance.Location = New System.Drawing.Point(96, 48)
        Me.NumTolerance.Name = "NumTolerance"
        Me.NumTolerance.NumericInputKeys = CType(232, C1.Win.C1Input.NumericInputKeyFlags)
        Me.NumTolerance.Size = New System.Drawing.Size(64, 20)
        Me.NumTolerance.TabIndex = 9
        Me.NumTolerance.Tag = Nothing
        Me.NumTolerance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumTolerance.Value = CType(0.00001, Double)
        Me.NumTolerance.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None
        '
        'LblTolerance
        '
        Me.LblTolerance.BackColor = System.Drawing.Color.Transparent
        Me.LblTolerance.Location = New System.Drawing.Point(32, 48)
        Me.LblTolerance.Name = "LblTolerance"
        Me.LblTolerance.Size = New System.Drawing.Size(64, 24)
        Me.LblTolerance.TabIndex = 8
        Me.LblTolerance.Text = "Tolerance"
        '
        'LblToleranceDescr
        '
        Me.LblToleranceDescr.BackColor = System.Drawing.Color.Transparent
        Me.LblToleranceDescr.Location = New System.Drawing.Point(16, 24)
        Me.LblToleranceDescr.Name = "LblToleranceDescr"
        Me.LblToleranceDescr.Size = New System.Drawing.Size(368, 24)
        Me.LblToleranceDescr.TabIndex = 7
        Me.LblToleranceDescr.Text = "The tolerance value is used to determine when two solutions are equal."
        '
        'GroupStopOpts
        '
        Me.GroupStopOpts.BackColor = System.Drawing.Color.Transparent
        Me.GroupStopOpts.Controls.Add(Me.ChkSuggestedSols)
        Me.GroupStopOpts.Controls.Add(Me.NumIterations)
        Me.GroupStopOpts.Controls.Add(Me.ChkAutomaticStop)
        Me.GroupStopOpts.Controls.Add(Me.ChkManualStop)
        Me.GroupStopOpts.Controls.Add(Me.ChkNumIterations)
        Me.GroupStopOpts.Location = New System.Drawing.Point(13, 40)
        Me.GroupStopOpts.Name = "GroupStopOpts"
        Me.GroupStopOpts.Size = New System.Drawing.Size(432, 130)
        Me.GroupStopOpts.TabIndex = 14
        Me.GroupStopOpts.TabStop = False
        Me.GroupStopOpts.Text = "Stop Options"
        '
        'ChkSuggestedSols
        '
        Me.ChkSuggestedSols.Location = New System.Drawing.Point(32, 96)
        Me.ChkSuggestedSols.Name = "ChkSuggestedSols"
        Me.ChkSuggestedSols.Size = New System.Drawing.Size(208, 24)
        Me.ChkSuggestedSols.TabIndex = 10
        Me.ChkSuggestedSols.Text = "Run only suggested solutions"
        '
        'NumIterations
        '
        Me.NumIterations.Location = New System.Drawing.Point(176, 24)
        Me.NumIterations.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumIterations.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumIterations.Name = "NumIterations"
        Me.NumIterations.Size = New System.Drawing.Size(64, 21)
        Me.NumIterations.TabIndex = 9
        Me.NumIterations.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumIterations.ThousandsSeparator = True
        Me.NumIterations.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'ChkAutomaticStop
        '
        Me.ChkAutomaticStop.Location = New System.Drawing.Point(32, 72)
        Me.ChkAutomaticStop.Name = "ChkAutomaticStop"
        Me.ChkAutomaticStop.Size = New System.Drawing.Size(128, 24)
        Me.ChkAutomaticStop.TabIndex = 6
        Me.ChkAutomaticStop.Text = "Automatic Stop"
        '
        'ChkManualStop
        '
        Me.ChkManualStop.Location = New System.Drawing.Point(32, 48)
        Me.ChkManualStop.Name = "ChkManualStop"
        Me.ChkManualStop.Size = New System.Drawing.Size(128, 24)
        Me.ChkManualStop.TabIndex = 5
        Me.ChkManualStop.Text = "Manual Stop"
        '
        'ChkNumIterations
        '
        Me.ChkNumIterations.Checked = True
        Me.ChkNumIterations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkNumIterations.Location = New System.Drawing.Point(32, 24)
        Me.ChkNumIterations.Name = "ChkNumIterations"
        Me.ChkNumIterations.Size = New System.Drawing.Size(168, 24)
        Me.ChkNumIterations.TabIndex = 4
        Me.ChkNumIterations.Text = "Number of simulations"
        '
        'BtnOptimize
        '
        Me.BtnOptimize.BackColor = System.Drawing.SystemColors.Control
        Me.BtnOptimize.Location = New System.Drawing.Point(184, 464)
        Me.BtnOptimize.Name = "BtnOptimize"
        Me.BtnOptimize.Size = New System.Drawing.Size(75, 30)
        Me.BtnOptimize.TabIndex = 20
        Me.BtnOptimize.Text = "Optimize"
        '
        'LabelTitle
        '
        Me.LabelTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelTitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelTitle.Location = New System.Drawing.Point(8, 8)
        Me.LabelTitle.Name = "LabelTitle"
        Me.LabelTitle.Size = New System.Drawing.Size(280, 24)
        Me.LabelTitle.TabIndex = 22
        Me.LabelTitle.Text = "Options"
        '
        'OptionsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(458, 500)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.BtnOptimize)
        Me.Controls.Add(Me.GroupPrecision)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Controls.Add(Me.TextSolutionsFile)
        Me.Controls.Add(Me.LblLogFile)
        Me.Controls.Add(Me.GroupTolerance)
        Me.Controls.Add(Me.GroupStopOpts)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "OptionsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "OptionsForm"
        Me.GroupPrecision.ResumeLayout(False)
        CType(Me.NumCIPct, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumMaxReps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumMinReps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumFixedReps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupTolerance.ResumeLayout(False)
        CType(Me.NumTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupStopOpts.ResumeLayout(False)
        CType(Me.NumIterations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
