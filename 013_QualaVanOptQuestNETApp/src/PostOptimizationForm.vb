''' <summary>
''' The best solutions of a finished optimization, best first. A chosen solution can be shown in
''' detail or written back to the model.
''' </summary>
Public Class PostOptimizationForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents BestGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents BtnDetails As System.Windows.Forms.Button
    Friend WithEvents BtnUpdateModel As System.Windows.Forms.Button
    Friend WithEvents BtnMoreSolutions As System.Windows.Forms.Button
    Friend WithEvents BtnRefine As System.Windows.Forms.Button
    Friend WithEvents BtnExport As System.Windows.Forms.Button

    Protected m_Problem As ProblemDefinition
    Protected m_Opt As Optimization
    Protected m_GridData As DataTable
    ''' <summary>
    ''' The number of best solutions listed. It starts at 10 and grows by 10 with each More
    ''' Solutions click.
    ''' </summary>
    Protected m_NumShown As Integer = 10

    ''' <summary>
    ''' The problem and the optimization are kept for Load, which uses both to fill the grid.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm, ByVal problem As ProblemDefinition, ByVal opt As Optimization)
        InitializeComponent()
        MdiParent = parent
        m_Problem = problem
        m_Opt = opt
    End Sub

    Private Sub InitializeComponent()
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.BestGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.BtnDetails = New System.Windows.Forms.Button
        Me.BtnUpdateModel = New System.Windows.Forms.Button
        Me.BtnMoreSolutions = New System.Windows.Forms.Button
        Me.BtnRefine = New System.Windows.Forms.Button
        Me.BtnExport = New System.Windows.Forms.Button
        Me.LabelTitle.Location = New System.Drawing.Point(8, 8)
        Me.LabelTitle.Size = New System.Drawing.Size(560, 20)
        Me.LabelTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.BestGrid.Location = New System.Drawing.Point(8, 32)
        Me.BestGrid.Size = New System.Drawing.Size(698, 280)
        Me.BestGrid.AllowUpdate = False
        Me.BestGrid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.BestGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.BtnDetails.Location = New System.Drawing.Point(8, 320)
        Me.BtnDetails.Size = New System.Drawing.Size(130, 24)
        Me.BtnUpdateModel.Location = New System.Drawing.Point(146, 320)
        Me.BtnUpdateModel.Size = New System.Drawing.Size(130, 24)
        Me.BtnMoreSolutions.Location = New System.Drawing.Point(284, 320)
        Me.BtnMoreSolutions.Size = New System.Drawing.Size(130, 24)
        Me.BtnRefine.Location = New System.Drawing.Point(422, 320)
        Me.BtnRefine.Size = New System.Drawing.Size(130, 24)
        Me.BtnRefine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnExport.Location = New System.Drawing.Point(560, 320)
        Me.BtnExport.Size = New System.Drawing.Size(130, 24)
        Me.BtnExport.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnDetails.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnUpdateModel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnMoreSolutions.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.ClientSize = New System.Drawing.Size(718, 352)
        Me.Controls.Add(Me.BestGrid)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.BtnDetails)
        Me.Controls.Add(Me.BtnUpdateModel)
        Me.Controls.Add(Me.BtnMoreSolutions)
        Me.Controls.Add(Me.BtnRefine)
        Me.Controls.Add(Me.BtnExport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.PostOptimizationFormStrings"
        End Get
    End Property

    Protected Overridable Sub InitForm()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        LabelTitle.Text = rm.GetString("STR_BESTSOLUTIONS")
        BtnDetails.Text = rm.GetString("STR_DETAILS")
        BtnUpdateModel.Text = rm.GetString("STR_UPDATEMODEL")
        BtnMoreSolutions.Text = rm.GetString("STR_MORESOLUTIONS")
        BtnRefine.Text = rm.GetString("STR_ADVOPTIMIZATION")
        BtnExport.Text = rm.GetString("STR_EXPORT")
    End Sub

    Private Sub PostOptimizationForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()
        RefreshBestSolutions()
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        ResizeForm(theMgr.ChildSize)
    End Sub

    ''' <summary>
    ''' Fills the grid with the best solutions, ranked, feasible ones first.
    ''' </summary>
    Public Sub RefreshBestSolutions()
        Try
            Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            ' The table is rebuilt from scratch on every refresh, so rows and columns from an
            ' earlier refresh are dropped.
            m_GridData = New DataTable("BestSolutions")
            m_GridData.Columns.Add(rm.GetString("STR_RANK"), GetType(Integer))
            m_GridData.Columns.Add(rm.GetString("STR_ITERATION"), GetType(Integer))
            m_GridData.Columns.Add(rm.GetString("STR_OBJECTIVE"), GetType(Double))
            m_GridData.Columns.Add(rm.GetString("STR_FEASIBLE"), GetType(Boolean))
            ' Decision-variable columns follow the collection order and use the same Included
            ' filter as the row loop below, so col lines up with column 4 onward.
            For Each var As DecisionVariable In m_Problem.DecisionVars
                If var.Included Then m_GridData.Columns.Add(var.Name, GetType(Double))
            Next
            ' Math.Max keeps a negative count from the optimizer at zero, which leaves the grid
            ' empty.
            Dim count As Integer = Math.Max(0, m_Opt.GetNumberofCompletedIterations())
            ' Ranks are 1-based. With 25 completed iterations, m_NumShown=10 lists ranks 1 to 10;
            ' after two clicks, m_NumShown=30 lists ranks 1 to 25.
            For n As Integer = 1 To Math.Min(m_NumShown, count)
                Dim sol As com.qualavan.optquest.COptQuestSolution = m_Opt.GetNthBestSolution(n)
                Dim row As DataRow = m_GridData.NewRow()
                row(0) = n
                row(1) = sol.GetIteration()
                row(2) = sol.GetObjectiveValue()
                row(3) = sol.IsFeasible()
                ' The first four columns are fixed: rank, iteration, objective and feasible.
                Dim col As Integer = 4
                For Each var As DecisionVariable In m_Problem.DecisionVars
                    If var.Included Then
                        row(col) = sol.GetVariableValue(var.OptQuestVar)
                        col += 1
                    End If
                Next
                m_GridData.Rows.Add(row)
            Next
            BestGrid.DataSource = m_GridData
            Grid.ColumnAutoSize(BestGrid)
            If m_GridData.Rows.Count > 0 Then BestGrid.SelectedRows.Add(0)
            ' The button stays enabled only if it already was and more ranks remain. With 25
            ' iterations, 25>10 keeps it on, while 25>30 turns it off. Once it is off, no later
            ' refresh turns it back on.
            BtnMoreSolutions.Enabled = BtnMoreSolutions.Enabled AndAlso count > m_NumShown
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub DisableMoreSolutions()
        BtnMoreSolutions.Enabled = False
    End Sub

    ''' <summary>
    ''' Rank of the chosen row, or 0 when none is chosen.
    ''' </summary>
    Protected Function SelectedRank() As Integer
        ' Callers treat 0 as no choice and act only when the rank is positive.
        If m_GridData Is Nothing OrElse m_GridData.Rows.Count = 0 Then Return 0
        Dim row As Integer = BestGrid.Row
        ' A selected row takes precedence over the grid's current row.
        If BestGrid.SelectedRows.Count > 0 Then row = BestGrid.SelectedRows(0)
        ' The rank is read from the row's own first cell rather than inferred from the row's
        ' position.
        Return CInt(BestGrid.Columns(0).CellValue(row))
    End Function

    ''' <summary>
    ''' This handler serves both the Details button and a double-click on the grid.
    ''' </summary>
    Private Sub BtnDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDetails.Click, BestGrid.DoubleClick
        Dim rank As Integer = SelectedRank()
        If rank > 0 Then CType(MdiParent, ExplorerForm).AddOneSolutionDetailNode(rank, m_Opt)
    End Sub

    Private Sub BtnUpdateModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnUpdateModel.Click
        Dim rank As Integer = SelectedRank()
        ' Writes the chosen ranked solution back to the model through the optimization.
        If rank > 0 Then m_Opt.WriteNthSolutionToModel(rank)
    End Sub

    ''' <summary>
    ''' Opens the refine node, where more replications or a rank and select of these solutions run.
    ''' </summary>
    Private Sub BtnRefine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnRefine.Click
        CType(MdiParent, ExplorerForm).AddAdvancedOptimizationNode()
    End Sub

    Private Sub BtnMoreSolutions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnMoreSolutions.Click
        ' Ten more ranks are added, and the grid is refilled from the start.
        m_NumShown += 10
        RefreshBestSolutions()
    End Sub

    Private Sub BestGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BestGrid.MouseUp
        Dim row As Integer = BestGrid.RowContaining(e.Y)
        If row < 0 Then Exit Sub
        BestGrid.SelectedRows.Clear()
        BestGrid.SelectedRows.Add(row)
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub

    Public Sub Print()
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        Grid.PrintGrid(BestGrid, theMgr.CurrentFile)
    End Sub

    Public Sub Export() Handles BtnExport.Click
        Grid.ExportGrid(BestGrid, "")
    End Sub
End Class
