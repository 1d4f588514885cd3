''' <summary>
''' One of the best solutions in detail: the value of each control and response, whether each
''' constraint holds, and the objective. The solution can be written back to the model.
''' </summary>
Public Class DisplayOneSolutionForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents DetailGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents BtnUpdateModel As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button

    Protected m_Problem As ProblemDefinition
    Protected m_Opt As Optimization
    ''' <summary>
    ''' Rank of the solution among the best ones. The same number selects it in Load and writes it
    ''' back in BtnUpdateModel_Click.
    ''' </summary>
    Protected m_Solution As Integer
    Protected m_GridData As DataTable

    Public Sub New(ByVal parent As ExplorerForm, ByVal problem As ProblemDefinition, ByVal solution As Integer, ByVal opt As Optimization)
        InitializeComponent()
        ' Load, BtnClose_Click and Print all cast MdiParent back to ExplorerForm, so it must be
        ' set before the form is shown.
        MdiParent = parent
        m_Problem = problem
        m_Solution = solution
        m_Opt = opt
    End Sub

    Private Sub InitializeComponent()
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.DetailGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.BtnUpdateModel = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.LabelTitle.Location = New System.Drawing.Point(8, 8)
        Me.LabelTitle.Size = New System.Drawing.Size(560, 20)
        Me.LabelTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.DetailGrid.Location = New System.Drawing.Point(8, 32)
        Me.DetailGrid.Size = New System.Drawing.Size(560, 280)
        Me.DetailGrid.AllowUpdate = False
        Me.DetailGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.BtnUpdateModel.Location = New System.Drawing.Point(8, 320)
        Me.BtnUpdateModel.Size = New System.Drawing.Size(130, 24)
        Me.BtnUpdateModel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnClose.Location = New System.Drawing.Point(146, 320)
        Me.BtnClose.Size = New System.Drawing.Size(130, 24)
        Me.BtnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.ClientSize = New System.Drawing.Size(580, 352)
        Me.Controls.Add(Me.DetailGrid)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.BtnUpdateModel)
        Me.Controls.Add(Me.BtnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    ''' <summary>
    ''' Overridable so that a derived form can load its strings from another resource base name.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.DisplayOneSolutionFormStrings"
        End Get
    End Property

    Private Sub DisplayOneSolutionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            Dim sol As com.qualavan.optquest.COptQuestSolution = m_Opt.GetNthBestSolution(m_Solution)
            LabelTitle.Text = rm.GetString("STR_SOLUTION") & " " & m_Solution.ToString() & " (" & rm.GetString("STR_ITERATION") & " " & sol.GetIteration().ToString() & ")"
            BtnUpdateModel.Text = rm.GetString("STR_UPDATEMODEL")
            BtnClose.Text = rm.GetString("STR_CLOSE")
            m_GridData = New DataTable("Solution")
            m_GridData.Columns.Add(rm.GetString("STR_NAME"), GetType(String))
            m_GridData.Columns.Add(rm.GetString("STR_VALUE"), GetType(String))
            ' Rows come in a fixed order: included decision variables, then included outputs, then
            ' constraints, and the objective last. Every value is turned into a string because the
            ' value column is String.
            For Each var As DecisionVariable In m_Problem.DecisionVars
                If var.Included Then m_GridData.Rows.Add(var.Name, sol.GetVariableValue(var.OptQuestVar).ToString())
            Next
            For Each outvar As OutputVariable In m_Problem.OutputVars
                If outvar.Included Then m_GridData.Rows.Add(outvar.SimulationOutput.DisplayName, sol.GetVariableValue(outvar.OptQuestVar).ToString())
            Next
            For Each con As Constraint In m_Problem.Constraints
                ' Constraints with no OptQuest constraint are skipped, since IsFeasible is called
                ' on that object.
                If con.Included AndAlso con.OptQuestConstraint IsNot Nothing Then
                    m_GridData.Rows.Add(con.Name, sol.IsFeasible(con.OptQuestConstraint).ToString())
                End If
            Next
            m_GridData.Rows.Add(rm.GetString("STR_OBJECTIVE"), sol.GetObjectiveValue().ToString())
            DetailGrid.DataSource = m_GridData
            Grid.ColumnAutoSize(DetailGrid)
            Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
            ' Takes the explorer's child size so the form fills the same area as the other node
            ' forms.
            ResizeForm(theMgr.ChildSize)
        Catch ex As Exception
            ' A failure before the DataSource line leaves the grid unbound and empty, and the
            ' error is only shown.
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub BtnUpdateModel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnUpdateModel.Click
        ' Uses the same rank as the grid. The grid and the form stay as they are after the write.
        m_Opt.WriteNthSolutionToModel(m_Solution)
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        CType(MdiParent, ExplorerForm).EndDisplayOneSolution()
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub

    Public Sub Print()
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        Grid.PrintGrid(DetailGrid, theMgr.CurrentFile)
    End Sub
End Class
