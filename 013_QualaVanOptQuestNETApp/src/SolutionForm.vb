''' <summary>
''' Progress of a running optimization: the status line, the best objective so far, and one row
''' for each solution as the engine completes it.
''' </summary>
Public Class SolutionForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both delegates take no parameters, matching RefreshDisplay and RefreshStatus.
    ''' </summary>
    Public Delegate Sub UpdateDisplay()
    Public Delegate Sub UpdateStatus()

    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelBest As System.Windows.Forms.Label
    Friend WithEvents SolutionGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Protected m_Problem As ProblemDefinition
    Protected m_Opt As Optimization
    Protected m_GridData As DataTable
    ''' <summary>
    ''' Iteration number of the last row added. It starts at 0, so a current solution whose
    ''' iteration is 0 is treated as already shown.
    ''' </summary>
    Protected m_LastIteration As Integer

    Public Sub New(ByVal parent As ExplorerForm)
        InitializeComponent()
        MdiParent = parent
        m_LastIteration = 0
    End Sub

    Private Sub InitializeComponent()
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.LabelBest = New System.Windows.Forms.Label
        Me.SolutionGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.LabelStatus.Location = New System.Drawing.Point(8, 8)
        Me.LabelStatus.Size = New System.Drawing.Size(560, 20)
        Me.LabelStatus.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.LabelBest.Location = New System.Drawing.Point(8, 32)
        Me.LabelBest.Size = New System.Drawing.Size(560, 20)
        Me.SolutionGrid.Location = New System.Drawing.Point(8, 60)
        Me.SolutionGrid.Size = New System.Drawing.Size(560, 300)
        Me.SolutionGrid.AllowUpdate = False
        Me.SolutionGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.ClientSize = New System.Drawing.Size(580, 380)
        Me.Controls.Add(Me.SolutionGrid)
        Me.Controls.Add(Me.LabelBest)
        Me.Controls.Add(Me.LabelStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.SolutionFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' Must be set before Opt, because setting Opt builds the columns from this problem's decision
    ''' variables.
    ''' </summary>
    Public Property OptProblem() As ProblemDefinition
        Get
            Return m_Problem
        End Get
        Set(ByVal Value As ProblemDefinition)
            m_Problem = Value
        End Set
    End Property

    ''' <summary>
    ''' The optimization shown; the form becomes its display and status routines.
    ''' </summary>
    Public Property Opt() As Optimization
        Get
            Return m_Opt
        End Get
        Set(ByVal Value As Optimization)
            m_Opt = Value
            ' The table is built before the callbacks are hooked, so RefreshDisplay always has a
            ' table to add to.
            CreateDataTable()
            m_Opt.DisplaySubroutine = AddressOf RefreshDisplay
            m_Opt.StatusSubroutine = AddressOf RefreshStatus
        End Set
    End Property

    ''' <summary>
    ''' Column layout: 0 is the iteration, 1 the objective, 2 feasibility, then one column for each
    ''' included control in DecisionVars order. RefreshDisplay fills the row in the same order,
    ''' starting at 3.
    ''' </summary>
    Protected Overridable Sub CreateDataTable()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        m_GridData = New DataTable("Solutions")
        m_GridData.Columns.Add(rm.GetString("STR_ITERATION"), GetType(Integer))
        m_GridData.Columns.Add(rm.GetString("STR_OBJECTIVE"), GetType(Double))
        m_GridData.Columns.Add(rm.GetString("STR_FEASIBLE"), GetType(Boolean))
        For Each var As DecisionVariable In m_Problem.DecisionVars
            If var.Included Then m_GridData.Columns.Add(var.Name, GetType(Double))
        Next
        SolutionGrid.DataSource = m_GridData
    End Sub

    ''' <summary>
    ''' Adds the solution that the engine has just completed and shows the best one.
    ''' </summary>
    Public Sub RefreshDisplay()
        Try
            Dim sol As com.qualavan.optquest.COptQuestSolution = m_Opt.GetCurrentSolution()
            ' The callback may fire more than once for the same solution. Only a new iteration
            ' number adds a row; for example, calls reporting iterations 4, 4 and 5 add rows for 4
            ' and 5 only.
            If sol IsNot Nothing AndAlso sol.GetIteration() <> m_LastIteration Then
                m_LastIteration = sol.GetIteration()
                Dim row As DataRow = m_GridData.NewRow()
                row(0) = sol.GetIteration()
                row(1) = sol.GetObjectiveValue()
                row(2) = sol.IsFeasible()
                Dim col As Integer = 3
                For Each var As DecisionVariable In m_Problem.DecisionVars
                    If var.Included Then
                        row(col) = sol.GetVariableValue(var.OptQuestVar)
                        col += 1
                    End If
                Next
                m_GridData.Rows.Add(row)
                Grid.ColumnAutoSize(SolutionGrid)
            End If
            ' Status is refreshed on every call, even when no row was added.
            RefreshStatus()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub RefreshStatus()
        Try
            Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            If m_Opt.OptimizationRunning Then
                ' While running, shows the iteration in progress: 7 completed iterations display
                ' as 8.
                LabelStatus.Text = rm.GetString("STR_RUNNING") & " " & (m_Opt.GetNumberofCompletedIterations() + 1).ToString()
            Else
                ' When the run is finished, shows the completed count followed by the termination
                ' text.
                LabelStatus.Text = rm.GetString("STR_COMPLETE") & " " & m_Opt.GetNumberofCompletedIterations().ToString() & " " & m_Opt.TerminationText
            End If
            ' GetBestSolution is only asked once an iteration has completed; before that, the best
            ' label keeps its text.
            If m_Opt.GetNumberofCompletedIterations() > 0 Then
                Dim best As com.qualavan.optquest.COptQuestSolution = m_Opt.GetBestSolution()
                LabelBest.Text = rm.GetString("STR_BEST") & " " & best.GetObjectiveValue().ToString() & " (" & rm.GetString("STR_ITERATION") & " " & best.GetIteration().ToString() & ")"
            End If
            ' Lets pending window messages, such as repaints, run before control goes back to the
            ' optimization.
            Application.DoEvents()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub

    Public Sub Print()
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        Grid.PrintGrid(SolutionGrid, theMgr.CurrentFile)
    End Sub
End Class
