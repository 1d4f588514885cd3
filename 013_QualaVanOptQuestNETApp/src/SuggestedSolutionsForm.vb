''' <summary>
''' List of the suggested solutions: an include check box, the name and the value of each
''' control for every suggested solution.
''' </summary>
Public Class SuggestedSolutionsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents SolutionListGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents AddBtn As System.Windows.Forms.Button
    Friend WithEvents ModifyBtn As System.Windows.Forms.Button
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button

    ''' <summary>
    ''' Every column layout and lookup below reads this problem's DecisionVars and
    ''' SuggestedSolutions.
    ''' </summary>
    Protected m_Problem As ProblemDefinition
    Protected m_GridData As DataTable

    Public Sub New(ByVal parent As ExplorerForm)
        InitializeComponent()
        MdiParent = parent
    End Sub

    Private Sub InitializeComponent()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        Me.LabelTitle = New System.Windows.Forms.Label
        Me.SolutionListGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.AddBtn = New System.Windows.Forms.Button
        Me.ModifyBtn = New System.Windows.Forms.Button
        Me.DeleteBtn = New System.Windows.Forms.Button
        Me.LabelTitle.Location = New System.Drawing.Point(8, 8)
        Me.LabelTitle.Size = New System.Drawing.Size(560, 20)
        Me.LabelTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.LabelTitle.Text = rm.GetString("STR_SUGGESTEDSOLUTIONS")
        Me.SolutionListGrid.Location = New System.Drawing.Point(8, 32)
        Me.SolutionListGrid.Size = New System.Drawing.Size(560, 280)
        Me.SolutionListGrid.AllowUpdate = True
        Me.SolutionListGrid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.SolutionListGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.AddBtn.Location = New System.Drawing.Point(8, 320)
        Me.ModifyBtn.Location = New System.Drawing.Point(106, 320)
        Me.DeleteBtn.Location = New System.Drawing.Point(204, 320)
        For Each b As Button In New Button() {Me.AddBtn, Me.ModifyBtn, Me.DeleteBtn}
            b.Size = New System.Drawing.Size(90, 24)
            b.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Next
        Me.AddBtn.Text = rm.GetString("STR_ADD")
        Me.ModifyBtn.Text = rm.GetString("STR_MODIFY")
        Me.DeleteBtn.Text = rm.GetString("STR_DELETE")
        Me.ClientSize = New System.Drawing.Size(580, 352)
        Me.Controls.Add(Me.SolutionListGrid)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.AddBtn)
        Me.Controls.Add(Me.ModifyBtn)
        Me.Controls.Add(Me.DeleteBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.SuggestedSolutionsFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' Column layout: 0 is the include box, 1 the name, 2 to TagColumn - 1 one value for each
    ''' included control, and the last column a hidden reference to the solution.
    ''' </summary>
    Protected ReadOnly Property IncludeColumn() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Reads m_GridData, so it is only valid after LoadGrid has built the table.
    ''' </summary>
    Protected ReadOnly Property TagColumn() As Integer
        Get
            Return m_GridData.Columns.Count - 1
        End Get
    End Property

    ''' <summary>
    ''' The problem whose suggested solutions are listed; setting it fills the list again.
    ''' </summary>
    Public Property Problem() As ProblemDefinition
        Get
            Return m_Problem
        End Get
        Set(ByVal Value As ProblemDefinition)
            m_Problem = Value
            ' Setting the problem always rebuilds the whole table.
            LoadGrid()
        End Set
    End Property

    Protected Sub LoadGrid()
        Try
            Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            m_GridData = New DataTable("SuggestedSolutions")
            m_GridData.Columns.Add(rm.GetString("STR_INCLUDED"), GetType(Boolean))
            m_GridData.Columns.Add(rm.GetString("STR_NAME"), GetType(String))
            For Each var As DecisionVariable In m_Problem.DecisionVars
                If var.Included Then m_GridData.Columns.Add(var.Name, GetType(Double))
            Next
            ' Holds the SuggestedSolution object itself, so each row maps back to its solution by
            ' reference rather than by name.
            m_GridData.Columns.Add("Internal Tag", GetType(Object))
            For Each sol As SuggestedSolution In m_Problem.SuggestedSolutions
                AddSolutionToList(sol)
            Next
            SolutionListGrid.DataSource = m_GridData
            ' Presentation and visibility are set after binding, because the grid's columns exist
            ' only once DataSource is assigned.
            SolutionListGrid.Columns(IncludeColumn).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
            SolutionListGrid.Splits(0).DisplayColumns(TagColumn).Visible = False
            Grid.ColumnAutoSize(SolutionListGrid)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the values in the same included-control order that LoadGrid used to create the
    ''' columns, so values line up with their headers.
    ''' </summary>
    Protected Sub FillRow(ByVal row As DataRow, ByVal sol As SuggestedSolution)
        row(IncludeColumn) = sol.Included
        row(1) = sol.Name
        Dim col As Integer = 2
        For Each var As DecisionVariable In m_Problem.DecisionVars
            If var.Included Then
                row(col) = sol.GetValue(var.VarID)
                col += 1
            End If
        Next
        row(TagColumn) = sol
    End Sub

    Protected Function FindSolutionInGrid(ByVal sol As SuggestedSolution) As DataRow
        For Each row As DataRow In m_GridData.Rows
            ' Matches by object identity, so two solutions with the same name are still told
            ' apart. Deleted rows are skipped.
            If row.RowState <> DataRowState.Deleted AndAlso row(TagColumn) Is sol Then Return row
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the list again when its value columns are no longer those of the included controls.
    ''' </summary>
    Protected Sub FollowIncludedControls()
        ' Nothing is built before Problem is first set.
        If m_GridData Is Nothing Then Return
        ' Joins the included control names with tabs and compares them with the shown value column
        ' names. For example, A and B included while A and C are shown gives "A\tB\t" against
        ' "A\tC\t", so the list is rebuilt; a change of order also triggers a rebuild.
        Dim included As String = ""
        For Each var As DecisionVariable In m_Problem.DecisionVars
            If var.Included Then included &= var.Name & vbTab
        Next
        Dim shown As String = ""
        For col As Integer = 2 To TagColumn - 1
            shown &= m_GridData.Columns(col).ColumnName & vbTab
        Next
        If included <> shown Then LoadGrid()
    End Sub

    Public Sub AddSolutionToList(ByVal sol As SuggestedSolution)
        ' The call from LoadGrid finds the new columns already matching, so it does not rebuild
        ' again. If a rebuild happens here, it may already add sol from the problem's list, and
        ' the duplicate check below then skips it.
        FollowIncludedControls()
        If m_GridData Is Nothing OrElse FindSolutionInGrid(sol) IsNot Nothing Then Return
        Dim row As DataRow = m_GridData.NewRow()
        FillRow(row, sol)
        m_GridData.Rows.Add(row)
    End Sub

    Public Sub UpdateSolutionInList(ByVal sol As SuggestedSolution)
        FollowIncludedControls()
        If m_GridData Is Nothing Then Return
        Dim row As DataRow = FindSolutionInGrid(sol)
        ' A solution not yet listed is added instead of updated.
        If row Is Nothing Then
            AddSolutionToList(sol)
        Else
            FillRow(row, sol)
        End If
    End Sub

    Public Sub UpdateSolution(ByVal sol As SuggestedSolution)
        UpdateSolutionInList(sol)
    End Sub

    Public Sub DeleteSuggestedSolution(ByVal sol As SuggestedSolution)
        If m_GridData Is Nothing Then Return
        Dim row As DataRow = FindSolutionInGrid(sol)
        If row IsNot Nothing Then m_GridData.Rows.Remove(row)
    End Sub

    ''' <summary>
    ''' Copies the include check boxes to the suggested solutions.
    ''' </summary>
    Public Sub UpdateIncludes()
        If m_GridData Is Nothing Then Return
        For Each row As DataRow In m_GridData.Rows
            ' Writes every row back, whether or not its box was changed.
            CType(row(TagColumn), SuggestedSolution).Included = Convert.ToBoolean(row(IncludeColumn))
        Next
    End Sub

    Protected Function SelectedSolution() As SuggestedSolution
        If m_GridData Is Nothing OrElse m_GridData.Rows.Count = 0 Then Return Nothing
        ' Takes the solution from the hidden tag column of the grid's current row; an empty table
        ' gives Nothing.
        Return CType(SolutionListGrid.Columns(TagColumn).CellValue(SolutionListGrid.Row), SuggestedSolution)
    End Function

    Private Sub AddBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        CType(MdiParent, ExplorerForm).AddNewSuggestedSolution()
    End Sub

    ''' <summary>
    ''' Double-clicking the grid does the same as the Modify button.
    ''' </summary>
    Private Sub ModifyBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifyBtn.Click, SolutionListGrid.DoubleClick
        Dim sol As SuggestedSolution = SelectedSolution()
        If sol IsNot Nothing Then CType(MdiParent, ExplorerForm).EditSuggestedSolution(sol)
    End Sub

    Private Sub DeleteBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        Dim sol As SuggestedSolution = SelectedSolution()
        If sol IsNot Nothing Then CType(MdiParent, ExplorerForm).DeleteSuggestedSolution(sol)
    End Sub

    Private Sub SolutionListGrid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles SolutionListGrid.BeforeColEdit
        ' Cancels edits in any column but the include box, so names and values change only through
        ' the solution editor.
        If e.ColIndex <> IncludeColumn Then e.Cancel = True
    End Sub

    Private Sub SuggestedSolutionsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Rechecks the columns each time the form is activated, so they catch up with changes to
        ' the included controls made while it was inactive.
        FollowIncludedControls()
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub

    Public Sub Print()
        ' Assumes the MDI parent is an ExplorerForm; the cast fails otherwise.
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        Grid.PrintGrid(SolutionListGrid, theMgr.CurrentFile)
    End Sub
End Class
