''' <summary>
''' Editor of one suggested solution: its name and the value of each included control. OK saves
''' the changes to the solution; the first change of an edit goes on the undo stack.
''' </summary>
Public Class SolutionEditorForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents NameText As System.Windows.Forms.TextBox
    Friend WithEvents ValueGrid As System.Windows.Forms.DataGridView
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button

    Protected m_Solution As SuggestedSolution
    Protected m_Problem As ProblemDefinition
    ''' <summary>
    ''' The included controls in grid row order; row i of ValueGrid belongs to m_Vars(i), and
    ''' SaveSolution relies on that match.
    ''' </summary>
    Protected m_Vars As New List(Of DecisionVariable)
    ''' <summary>
    ''' True while EditSolution fills the controls, so that loading does not count as a user change.
    ''' </summary>
    Protected m_ignoreChangeEvent As Boolean

    Public Sub New(ByVal parent As ExplorerForm)
        InitializeComponent()
        MdiParent = parent
    End Sub

    Private Sub InitializeComponent()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        Me.LabelName = New System.Windows.Forms.Label
        Me.NameText = New System.Windows.Forms.TextBox
        Me.ValueGrid = New System.Windows.Forms.DataGridView
        Me.BtnOK = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.LabelName.Location = New System.Drawing.Point(8, 11)
        Me.LabelName.Size = New System.Drawing.Size(80, 20)
        Me.LabelName.Text = rm.GetString("STR_NAME")
        Me.NameText.Location = New System.Drawing.Point(92, 8)
        Me.NameText.Size = New System.Drawing.Size(300, 20)
        Me.ValueGrid.Location = New System.Drawing.Point(8, 40)
        Me.ValueGrid.Size = New System.Drawing.Size(560, 260)
        Me.ValueGrid.AllowUserToAddRows = False
        Me.ValueGrid.AllowUserToDeleteRows = False
        Me.ValueGrid.RowHeadersVisible = False
        Me.ValueGrid.Columns.Add("Name", rm.GetString("STR_CONTROL"))
        Me.ValueGrid.Columns.Add("Value", rm.GetString("STR_VALUE"))
        Me.ValueGrid.Columns(0).ReadOnly = True
        Me.ValueGrid.Columns(0).Width = 250
        Me.ValueGrid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.BtnOK.Location = New System.Drawing.Point(8, 310)
        Me.BtnCancel.Location = New System.Drawing.Point(106, 310)
        Me.BtnOK.Size = New System.Drawing.Size(90, 24)
        Me.BtnCancel.Size = New System.Drawing.Size(90, 24)
        Me.BtnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Me.BtnOK.Text = rm.GetString("STR_OK")
        Me.BtnCancel.Text = rm.GetString("STR_CANCEL")
        Me.ClientSize = New System.Drawing.Size(580, 342)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.NameText)
        Me.Controls.Add(Me.ValueGrid)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
    End Sub

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.SolutionEditorFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' Shows the solution's name and values for editing.
    ''' </summary>
    Public Sub EditSolution(ByVal sol As SuggestedSolution, ByVal problem As ProblemDefinition)
        ' Set before filling, because the TextChanged event raised by setting NameText would
        ' otherwise enable OK and push an undo entry.
        m_ignoreChangeEvent = True
        m_Solution = sol
        m_Problem = problem
        ' A solution without its own variable list takes the problem's list.
        If sol.DecVars Is Nothing Then sol.DecVars = problem.DecisionVars
        NameText.Text = sol.Name
        ValueGrid.Rows.Clear()
        m_Vars.Clear()
        For Each var As DecisionVariable In problem.DecisionVars
            If var.Included Then
                m_Vars.Add(var)
                ValueGrid.Rows.Add(var.Name, sol.GetValue(var.VarID).ToString())
            End If
        Next
        ' OK starts disabled, and its enabled state doubles as the flag for unsaved edits.
        BtnOK.Enabled = False
        m_ignoreChangeEvent = False
    End Sub

    Private Sub ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NameText.TextChanged
        If m_ignoreChangeEvent OrElse m_Solution Is Nothing Then Return
        ' Only the first change of an edit enables OK and records the solution on the undo stack.
        ' Later changes find OK already enabled and do nothing.
        If Not BtnOK.Enabled Then
            BtnOK.Enabled = True
            CType(MdiParent, ExplorerForm).UpdateUndoStack(m_Solution, UndoObject.UndoActionType.UNDOMODIFY)
        End If
    End Sub

    ''' <summary>
    ''' Edits in the grid go through the same first-change logic as edits to the name.
    ''' </summary>
    Private Sub ValueGrid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ValueGrid.CellValueChanged
        ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Writes the name and the values that parse as numbers to the solution.
    ''' </summary>
    Protected Sub SaveSolution()
        m_Solution.Name = NameText.Text
        For i As Integer = 0 To m_Vars.Count - 1
            Dim value As Double
            ' A cell that does not parse in the current culture, such as "abc", leaves the
            ' solution's old value in place without a message.
            If Double.TryParse(Convert.ToString(ValueGrid.Rows(i).Cells(1).Value), value) Then
                m_Solution.SetValue(m_Vars(i), value)
            End If
        Next
        m_Solution.Modified = True
        ' Validity is recomputed after every save, whatever was changed.
        m_Solution.Valid = m_Solution.ValidBounds()
    End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        SaveSolution()
        ' Clearing OK means SaveEditorChanges will not prompt again for edits already saved.
        BtnOK.Enabled = False
        CType(MdiParent, ExplorerForm).EndEdit()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        BtnOK.Enabled = False
        CType(MdiParent, ExplorerForm).EndEdit()
    End Sub

    Public Function SaveEditorChanges() As DialogResult
        ' No unsaved edit gives No without a prompt. Yes saves, and Cancel leaves OK enabled so
        ' the edit stays pending.
        If Not BtnOK.Enabled Then Return DialogResult.No
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        Dim ret As DialogResult = MessageBox.Show(rm.GetString("STR_CONFIRMSAVE"), Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If ret = DialogResult.Yes Then SaveSolution()
        If ret <> DialogResult.Cancel Then BtnOK.Enabled = False
        Return ret
    End Function

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
    End Sub
End Class
