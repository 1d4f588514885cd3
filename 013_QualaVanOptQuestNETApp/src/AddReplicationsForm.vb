''' <summary>
''' Progress of more replications of the best solutions: one row for each solution being refined, with its replications so far and
''' its mean objective.
''' </summary>
Public Class AddReplicationsForm
    Inherits System.Windows.Forms.Form

    Public Delegate Sub UpdateDisplay()

    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents RefineGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Protected m_Opt As Optimization
    Protected m_GridData As DataTable

    Public Sub New(ByVal parent As ExplorerForm, ByVal opt As Optimization)
        InitializeComponent()
        MdiParent = parent
        m_Opt = opt
        ' From here on the optimization can call RefreshDisplay while replications run, so the
        ' form needs to exist before they start for the grid to update.
        m_Opt.ReplicationDisplaySubroutine = AddressOf RefreshDisplay
    End Sub

    Private Sub InitializeComponent()
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.RefineGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.LabelStatus.Location = New System.Drawing.Point(8, 8)
        Me.LabelStatus.Size = New System.Drawing.Size(560, 20)
        Me.LabelStatus.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.RefineGrid.Location = New System.Drawing.Point(8, 32)
        Me.RefineGrid.Size = New System.Drawing.Size(560, 300)
        Me.RefineGrid.AllowUpdate = False
        Me.RefineGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.ClientSize = New System.Drawing.Size(580, 352)
        Me.Controls.Add(Me.RefineGrid)
        Me.Controls.Add(Me.LabelStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.AddReplicationsFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' Shows the solutions being refined with the replications run so far.
    ''' </summary>
    Public Sub RefreshDisplay()
        Try
            Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            ' A new table is built on each refresh, so the rows are rebuilt rather than appended,
            ' and the column headings come from the resources.
            m_GridData = New DataTable("Refine")
            m_GridData.Columns.Add(rm.GetString("STR_RANK"), GetType(Integer))
            m_GridData.Columns.Add(rm.GetString("STR_ITERATION"), GetType(Integer))
            m_GridData.Columns.Add(rm.GetString("STR_REPLICATIONS"), GetType(Integer))
            m_GridData.Columns.Add(rm.GetString("STR_OBJECTIVE"), GetType(Double))
            m_GridData.Columns.Add(rm.GetString("STR_STDDEV"), GetType(Double))
            ' Rows are limited to what exists. For example, 5 solutions to refine with 3 completed
            ' iterations gives 3 rows, and a negative completed count gives none.
            Dim count As Integer = Math.Min(m_Opt.ReplicationSolutionCount, Math.Max(0, m_Opt.GetNumberofCompletedIterations()))
            For n As Integer = 1 To count
                ' n is the 1-based rank, and it is also shown in the first column.
                Dim sol As com.qualavan.optquest.COptQuestSolution = m_Opt.GetNthBestSolution(n)
                m_GridData.Rows.Add(n, sol.GetIteration(), sol.GetReplication(), sol.GetObjectiveValue(), sol.GetReplicationStandardDeviation())
            Next
            RefineGrid.DataSource = m_GridData
            Grid.ColumnAutoSize(RefineGrid)
            Dim current As com.qualavan.optquest.COptQuestSolution = m_Opt.GetCurrentSolution()
            ' With no current solution, the status line keeps its earlier text.
            If current IsNot Nothing Then
                LabelStatus.Text = rm.GetString("STR_RUNNING") & " " & rm.GetString("STR_ITERATION") & " " & current.GetIteration().ToString() & ", " & rm.GetString("STR_REPLICATIONS") & " " & current.GetReplication().ToString()
            End If
            ' Processes pending window messages, so the grid and label repaint before control
            ' returns to the caller.
            Application.DoEvents()
        Catch ex As Exception
            ' Errors are shown to the user and not passed back to the caller.
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub ReplicationsComplete()
        RefreshDisplay()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        ' Replaces the running status that RefreshDisplay may have just set.
        LabelStatus.Text = rm.GetString("STR_COMPLETE")
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub

    Public Sub Print()
        ' The cast throws if the MDI parent is not an ExplorerForm.
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        Grid.PrintGrid(RefineGrid, theMgr.CurrentFile)
    End Sub
End Class
