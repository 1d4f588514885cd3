Option Strict Off

#Region " Imports "

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Resources
Imports System.Reflection
Imports com.qualavan.optquest
#End Region

''' <summary>
''' Reuses the constraint editor with only the maximize and minimize choices shown.
''' </summary>
Public Class ObjectiveEditor
  Inherits ConstraintForm
  '
  ' This form is used to show and edit objectives
  '
  #Region " Instance Variables "

  '
  ' The objective to be displayed in the editor
  '
  Protected m_objective As Objective


#End Region

  Public Sub New(ByVal parent As ExplorerForm)
    '
    ' Call the constructor in the base class
    '
    MyBase.New(parent)
  End Sub

  '
  ' Overrides Mybase.InitForm
  '
  Protected Overrides Sub InitForm()
    '
    ' Set the caption on the form
    '
    Dim mgr As ResourceManager
    Try
      '
      ' Obtain the resource manager
      '
      mgr = New ResourceManager(MyStrings, Me.GetType.Assembly)

      '
      ' Set the captions on the various labels
      '
      TreeView1.Nodes.Item(0).Text = mgr.GetString("STR_VARIABLENODE")
      TreeView1.Nodes.Item(1).Text = mgr.GetString("STR_OUTPUTNODE")
      SumAllBtn.Text = mgr.GetString("STR_SUMALLVARS")
      ' Turn the inequality and equality buttons off
      MaximizeBtn.Visible = True
      MinimizeBtn.Visible = True
      ' An objective has a direction rather than a relation, so the inequality and equality
      ' choices are hidden.
      BtnLE.Visible = False
      BtnEq.Visible = False
      BtnGE.Visible = False
    Catch ex As Exception
      '
      ' Display the error
      '
      OptQuestEx.ShowException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' An enabled OK button marks pending changes, and SaveEditorChanges prompts only while it is
  ''' enabled. A new objective therefore starts out as pending.
  ''' </summary>
  Public Sub EditObjective(ByVal obj As Objective, ByVal problem As ProblemDefinition)
    '
    ' Edit the objective in object form
    '
    Try
      '
      ' Disable the OK button if this is not a new objective
      '
      BtnOK.Enabled = obj.NewObjective

      '
      ' Disable the check expression button if there is no expression
      '
      If obj.Expression.Length = 0 Then BtnCheckExp.Enabled = False
      '
      ' Ignore any editor text changed events
      '
      m_ignoreTextChangeEvent = True
      '
      ' Save the objective and the problem
      '
      m_objective = obj
      ' The editor holds an objective here, so no constraint stays attached from an earlier
      ' edit.
      m_constraint = Nothing
      m_problem = problem
      '
      ' Load the variable tree
      '
      LoadVariableTree()
      LoadOutputVariableTree()
      '
      ' Set the active objective control values
      '
      ConstraintName = obj.Name
      ' These assignments run while text change events are ignored, so loading the fields is not
      ' counted as an edit.
      Description = obj.Description
      Expression = obj.Expression
      If obj.Maximize Then
        MaximizeBtn.Checked = True
      Else
        MinimizeBtn.Checked = True
      End If
      '
      ' Ensure that the expression is checked
      '
      CheckExpression()
      '
      ' Move the cursor to the end of the text
      '
      Dim pos As Integer
      ' Places the caret after the loaded expression.
      pos = ExprTxt.Text.Length
      ExprTxt.SelectionStart = pos
    Catch ex As Exception
      OptQuestEx.ShowException(ex)
    Finally
      ' Reset even after a failed load, since otherwise every later keystroke would be ignored.
      m_ignoreTextChangeEvent = False
    End Try
  End Sub

  '
  ' Overrides Mybase.Check
  '
  Protected Overrides Sub Check()
    '
    ' Would be nice not to have this in here, but we permit no expression
    '
    If m_objective.Expression.Length = 0 Then
      ' An empty expression is allowed. It is marked invalid and nonlinear without validation,
      ' and any earlier error text stays on the field.
      m_objective.ValidExpression = False
      m_objective.LinearExpression = False
      Return
    End If
    '
    ' Show a wait cursor
    '
    Cursor = Cursors.WaitCursor
    '
    ' Error handling
    '
    Try
      '
      ' Defer error handling until we save
      '
      m_problem.ValidateObjective(m_objective)
      '
      ' No errors were encountered, so clear the error text
      '
      ErrProvider.SetError(ExprTxt, "")
    Catch except As COptQuestException
      '
      ' Set the text in the error provider
      '
      ErrProvider.SetError(ExprTxt, except.Description)
    Catch except As Exception
      '
      ' Pass any other exception back to the form
      '
      OptQuestEx.ShowException(except)
    Finally
      '
      ' Change the cursor back
      '
      Cursor = Cursors.Default
    End Try
  End Sub

  '
  ' Overrides Mybase.CheckExpression
  '
  Protected Overrides Sub CheckExpression()
    '
    ' Do not attempt to check the expression if an opt is running
    '
    Dim obj As Objective = Nothing
    Dim form As ExplorerForm
    '
    ' Get a reference to the parent form
    '
    form = MdiParent
    '
    ' Do not continue if we are busy
    '
    If form.OptInProgress Then Exit Sub
    '
    ' Create a temporary objective with only valid information
    ' so we don't get unexpected errors
    '
    Try
      '
      ' Load the objective with values and then check expression
      '
      obj = New Objective
      ' A copy built from the current fields is validated, so m_objective keeps its stored
      ' values until Save.
      obj.Name = ConstraintName
      obj.Description = Description
      obj.Expression = Expression
      obj.Maximize = MaximizeBtn.Checked
      obj.NewObjective = False
      '
      ' Don't do anything if this is a null expression
      '
      If obj.Expression.Length = 0 Then
        ' These flags change only the temporary copy. The exit just skips validation and leaves
        ' the error text as it was.
        obj.ValidExpression = False
        obj.LinearExpression = False
        Exit Sub
      End If
    Catch except As Exception
      OptQuestEx.ShowException(except)
    End Try
    '
    ' Show a wait cursor
    '
    Cursor = Cursors.WaitCursor
    '
    ' Error handling
    '
    Try
      '
      ' Defer error handling until we save
      '
      m_problem.ValidateObjective(obj)
      '
      ' No errors were encountered, so clear the error text
      '
      ErrProvider.SetError(ExprTxt, "")
    Catch except As COptQuestException
      '
      ' Set the text in the error provider
      '
      ErrProvider.SetError(ExprTxt, except.Description)
    Catch except As Exception
      '
      ' Pass any other exception back to the form
      '
      OptQuestEx.ShowException(except)
    Finally
      '
      ' Change the cursor back
      '
      Cursor = Cursors.Default
    End Try
  End Sub

  '
  ' Overrides Mybase.Save
  '
  Protected Overrides Sub Save()
    '
    ' Save the state of the object internally
    '
    m_objective.Name = ConstraintName
    m_objective.Description = Description
    m_objective.Expression = Expression
    m_objective.Maximize = MaximizeBtn.Checked
    ' Cleared before the check so that a later cancel or discard no longer deletes this
    ' objective.
    m_objective.NewObjective = False
    '
    ' Save the changes to the editor before we check (this time in error)
    '
    Check()
  End Sub

  '
  ' Overrides Mybase.CancelEdit
  '
  Protected Overrides Sub CancelEdit()
    '
    ' Disable the OK button
    '
    BtnOK.Enabled = False
    '
    ' End the edit of this object on the explorer form
    '
    Dim form1 As ExplorerForm
    form1 = MdiParent
    '
    ' If we were in the process of creating a new objective, the act
    ' of canceling the changes in the editor should cause the objective
    ' object to be deleted.
    '
    If m_objective.NewObjective Then
      ' Nothing was written into an existing objective before Save, so ending the edit keeps its
      ' stored values.
      form1.DeleteObjective(m_objective)
    Else
      form1.EndEdit()
    End If
  End Sub

  '
  ' Overrides Mybase.SaveEditorChanges
  '
  Public Overrides Function SaveEditorChanges() As System.Windows.Forms.DialogResult
    '
    ' Save the changes in the window if they exist
    '
    Try
      ' Without pending changes, No is returned and the user is not asked.
      If Not BtnOK.Enabled Then Return DialogResult.No
      '
      ' Add the objective to the collections and update the views
      '
      Dim resx As ResourceManager
      resx = New ResourceManager(MyStrings, Me.GetType.Assembly)
      Dim answer As DialogResult
      answer = MessageBox.Show( _
        resx.GetString("STR_CONFIRMSAVE"), _
        Application.ProductName, _
        MessageBoxButtons.YesNoCancel, _
        MessageBoxIcon.Question, _
        MessageBoxDefaultButton.Button1)
      ' Cancel changes nothing and is passed back so the caller can stop closing the window.
      Select Case answer
        Case DialogResult.Yes
          '
          ' User wants to save changes
          '
          Save()
        Case DialogResult.No
          '
          ' User wants to discard pending changes
          '
          If m_objective.NewObjective Then
            Dim parent As ExplorerForm
            parent = MdiParent
            parent.DeleteObjective(m_objective)
          End If
      End Select
      Return answer
    Catch ex As Exception
      ' After an error no value is returned, so the caller receives DialogResult.None.
      OptQuestEx.ShowException(ex)
    End Try
  End Function

  Private Sub ObjectiveEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' Each activation resets both buttons from the stored objective, which replaces an unsaved
    ' direction choice.
    MaximizeBtn.Checked = m_objective.Maximize
    MinimizeBtn.Checked = Not m_objective.Maximize
  End Sub
End Class
