' An editing form for one constraint, shown as an MDI child of an ExplorerForm, on which the user
' writes a constraint expression over the problem's decision and output variables. EditConstraint
' must be called first: it stores the constraint and problem in m_constraint and m_problem, fills
' the two-root tree and copies the fields into the text boxes. Clicking tree nodes and keypad
' buttons pastes text into ExprTxt at the caret, and validation goes through the problem's
' ValidateConstraint, with any error shown on the error provider. OK saves into the constraint and
' ends editing on the parent, while Cancel deletes a constraint that is still new.
' m_ignoreTextChangeEvent stops programmatic text changes from enabling OK or recording undo.
Option Strict On
Option Explicit On 

Partial Public Class ConstraintForm
	Inherits System.Windows.Forms.Form

    'The constraint being edited

    'The problem that contains the constraint

    'When true, ignore text changes

    'Name of the string resources of this form
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            ' Base name of the resource set that InitForm and the message boxes read strings from;
            ' derived forms can override it to use their own set.
            Return "QualaVan.OptQuestNETApp.ConstraintFormStrings"
        End Get
    End Property

    'Resize the child form
    Public Sub ResizeForm(ByVal size As System.Drawing.Size)
        Me.Size = size
    End Sub


    'Initialize Form
    Private Sub ConstraintForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Strings are applied before the form is resized to the parent's child size, and the cast
        ' means the MDI parent must be an ExplorerForm.
        InitForm()

        Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ResizeForm(parent.ChildSize)

    End Sub

    ''' <summary>
    ''' Initialize the form with strings
    ''' </summary>
    ''' <remarks>
    ''' * STR_VARIABLENODE
    ''' * STR_OUTPUTNODE
    ''' * STR_SUMALLVARS
    ''' </remarks>
    Protected Overridable Sub InitForm()
        Try


            ' A new ResourceManager is built on each call; the strings come from this form's own
            ' assembly under the MyStrings base name.
            Dim myStrings As New System.Resources.ResourceManager( _
                Me.MyStrings, _
                Me.GetType().Assembly)

            ' The tree must already hold at least two root nodes: index 0 for decision variables
            ' and index 1 for output variables, and later code relies on that order.
            Me.TreeView1.Nodes.Item(0).Text = myStrings.GetString("STR_VARIABLENODE")
            Me.TreeView1.Nodes.Item(1).Text = myStrings.GetString("STR_OUTPUTNODE")
            Me.SumAllBtn.Text = myStrings.GetString("STR_SUMALLVARS")

            Me.MaximizeBtn.Visible = False
            Me.MinimizeBtn.Visible = False
            Me.BtnLE.Visible = True
            Me.BtnEq.Visible = True
            Me.BtnGE.Visible = True

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub


    'Load trees
    Protected Sub LoadVariableTree()

        Try
            ' Children are cleared first so that calling this again after EditConstraint rebuilds
            ' the list rather than adding duplicates.
            Dim parentNode As System.Windows.Forms.TreeNode = Me.TreeView1.Nodes.Item(0)
            Dim varNode As System.Windows.Forms.TreeNode
            parentNode.Nodes.Clear()

            Dim var As DecisionVariable
            For Each var In Me.m_problem.DecisionVars
                ' Only included variables are listed, and each node's Tag holds the variable so
                ' that the mouse handler can read its bracketed name back.
                If var.Included Then
                    varNode = New System.Windows.Forms.TreeNode(var.NodeLabel)
                    varNode.Tag = var
                    parentNode.Nodes.Add(varNode)
                End If
            Next

            Me.TreeView1.Nodes.Item(0).Expand()

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub

    'Load output variables
    Protected Sub LoadOutputVariableTree()

        Try
            ' Same as LoadVariableTree, but it fills root node 1 from the problem's output
            ' variables.
            Dim parentNode As System.Windows.Forms.TreeNode = Me.TreeView1.Nodes.Item(1)
            Dim varNode As System.Windows.Forms.TreeNode
            parentNode.Nodes.Clear()

            Dim var As OutputVariable
            For Each var In Me.m_problem.OutputVars
                If var.Included Then
                    varNode = New System.Windows.Forms.TreeNode(var.NodeLabel)
                    varNode.Tag = var
                    parentNode.Nodes.Add(varNode)
                End If
            Next

            Me.TreeView1.Nodes.Item(1).Expand()

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub

    Protected Property ConstraintName() As String
        Get
            ' Reading the name has a side effect: a blank name sets the STR_BLANKFIELD error on
            ' NameText, so Save and CheckExpression both flag an empty name.
            If Me.NameText.Text.Length = 0 Then
                Dim myStrings As New System.Resources.ResourceManager( _
                               Me.MyStrings, _
                               Me.GetType().Assembly)

                Me.ErrProvider.SetError(NameText, myStrings.GetString("STR_BLANKFIELD"))
            Else
                Me.ErrProvider.SetError(NameText, "")
            End If


            Return Me.NameText.Text
        End Get

        Set(ByVal Value As String)
            Me.NameText.Text = Value
        End Set
    End Property

    Protected Property Description() As String
        Get
            Return Me.DescrText.Text
        End Get

        Set(ByVal Value As String)
            Me.DescrText.Text = Value
        End Set
    End Property

    Protected Property Expression() As String
        Get
            Return Me.ExprTxt.Text
        End Get

        Set(ByVal Value As String)
            Me.ExprTxt.Text = Value
        End Set
    End Property

    'Set the object to edit
    Public Sub EditConstraint(ByVal constraint As Constraint, ByVal problem As ProblemDefinition)
        Try
            'Disable OK button if we're editing an existing constraint
            Me.BtnOK.Enabled = constraint.NewConstraint

            'Disable CheckExpression if expression is empty
            If constraint.Expression.Length = 0 Then
                Me.BtnCheckExp.Enabled = False
            End If

            ' Set before any text box is filled, so the TextChanged handlers neither enable OK nor
            ' push an undo entry. Finally always clears it again, even after an exception.
            Me.m_ignoreTextChangeEvent = True

            Me.m_constraint = constraint
            Me.m_problem = problem

            ' m_problem must be set before the trees load, because both loaders read its variable
            ' lists.
            LoadVariableTree()
            LoadOutputVariableTree()

            Me.ConstraintName = constraint.Name
            Me.Description = constraint.Description
            Me.Expression = constraint.Expression

            ' Validates a copy built from the text boxes just filled, so any error shows on
            ' ExprTxt as soon as the form opens, without changing the constraint.
            Me.CheckExpression()

            ' With an expression present, focus goes to ExprTxt with the caret at its end (for
            ' example, length 12 gives SelectionStart 12). Otherwise focus goes to the name box.
            Dim nChar As Integer = Me.ExprTxt.Text.Length
            If nChar > 0 Then
                Me.ActiveControl = Me.ExprTxt
                Me.ExprTxt.SelectionStart = nChar

            Else
                Me.ActiveControl = Me.NameText
                Me.NameText.Focus()
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            Me.m_ignoreTextChangeEvent = False
        End Try
    End Sub

    Protected Overridable Sub Save()

        ' Copies the three text fields into the constraint being edited. Reading ConstraintName
        ' here also flags a blank name.
        Me.m_constraint.Name = Me.ConstraintName
        Me.m_constraint.Description = Me.Description
        Me.m_constraint.Expression = Me.Expression

        ' Once saved, the constraint no longer counts as new, so a later Cancel or No in
        ' SaveEditorChanges ends the edit instead of deleting it.
        Me.m_constraint.NewConstraint = False

        'Force a check now that something has changed.
        Me.Check()

    End Sub


    Private Sub SumAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SumAllBtn.Click
        Try
            ' Builds a unit-weight sum over the included decision variables. For included x and y
            ' and excluded z, it gives "1 * [x] + 1 * [y]". With none included, an empty string is
            ' inserted.
            Dim strExpr As System.Text.StringBuilder = New System.Text.StringBuilder()
            Dim bFirst As Boolean = True
            Dim var As DecisionVariable
            For Each var In Me.m_problem.DecisionVars

                'Add included to the sum
                If var.Included Then
                    If Not bFirst Then strExpr.Append(" + ")

                    strExpr.Append("1 * [" + var.Name + "]")
                    bFirst = False

                End If
            Next

            InsertTextInExpression(strExpr.ToString)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub InsertTextInExpression(ByVal text As String)
        ' Inserts text by pasting it through the clipboard, so it replaces any selected text in
        ' ExprTxt and goes through the box's normal TextChanged path.
        Dim undoData As New Object

        Try
            Dim nStartPos As Integer = ExprTxt.SelectionStart

            'Save previous contents of clipboard
            undoData = Clipboard.GetDataObject

            ' Overwrites the clipboard for the paste. The earlier contents are put back only if
            ' GetDataObject returned something.
            Clipboard.SetDataObject(text)

            ExprTxt.Paste()

            ' Moves the caret to just after the inserted text. For example, a start of 5 and text
            ' " + " (three characters) give position 8.
            ExprTxt.SelectionStart = nStartPos + text.Length
            Me.ActiveControl = Me.ExprTxt

            'Restore contents of clipboard
            If undoData IsNot Nothing Then
                Clipboard.SetDataObject(undoData)
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub

    Protected Overridable Sub Check()
        Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)

        ' No validation takes place while an optimization is running on the parent.
        If parent.OptInProgress Then
            Return
        End If

        Dim bNewConstraint As Boolean = True

        ' An empty expression is marked invalid and nonlinear without calling the validator.
        If Me.m_constraint.Expression.Length = 0 Then
            Me.m_constraint.ValidExpression = False
            Me.m_constraint.LinearExpression = False
            Return
        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try

            ' Validates the stored constraint itself, so ValidateConstraint can update it. On
            ' success, any earlier error on ExprTxt is cleared.
            m_problem.ValidateConstraint(m_constraint)

            Me.ErrProvider.SetError(Me.ExprTxt, "")


        Catch ex As com.qualavan.optquest.COptQuestException
            ' Validation errors from the OptQuest library are shown as the ExprTxt error text, not
            ' as a dialog. Any other exception is shown through OptQuestEx.
            Me.ErrProvider.SetError(Me.ExprTxt, ex.Description)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    'Like Check, but different because it doesn't save changes to the constraint.
    Protected Overridable Sub CheckExpression()
        Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)

        If parent.OptInProgress Then
            Return
        End If

        ' Works on a throwaway Constraint filled from the text boxes, so m_constraint keeps its
        ' values until Save.
        Dim constraint As New Constraint()
        Dim bNewConstraint As Boolean = True

        Try
            constraint.Name = ConstraintName
            constraint.Description = Description
            constraint.Expression = Expression

            constraint.NewConstraint = False

            If constraint.Expression.Length = 0 Then
                constraint.ValidExpression = False
                constraint.LinearExpression = False
                ' An empty expression returns here without calling the validator, and the error
                ' shown on ExprTxt is cleared.
                Me.ErrProvider.SetError(Me.ExprTxt, "")
                Return
            End If


        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

        ' The wait cursor is set only around the validator call, and Finally restores the default
        ' cursor on every path.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try

            m_problem.ValidateConstraint(constraint)
            Me.ErrProvider.SetError(Me.ExprTxt, "")
            Return

        Catch ex As com.qualavan.optquest.COptQuestException
            Me.ErrProvider.SetError(Me.ExprTxt, ex.Description)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    Private Sub BtnCheckExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheckExp.Click
        ' Reads the result that CheckExpression leaves in the error provider: empty or whitespace
        ' error text counts as valid. If an optimization is in progress, the check is skipped and
        ' whatever error text was already there is reported.
        Me.CheckExpression()

        Dim myStrings As New System.Resources.ResourceManager( _
            Me.MyStrings, _
            Me.GetType().Assembly)

        Dim message As String = Me.ErrProvider.GetError(ExprTxt)
        message = message.Trim
        If message.Length = 0 Then
            MessageBox.Show(myStrings.GetString("STR_VALIDEXP"), _
                  myStrings.GetString("STR_VALIDEXPHDR"), _
                   MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else
            MessageBox.Show(message, _
                myStrings.GetString("STR_INVALIDEXP"), _
                 MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

    End Sub

    Private Sub MyTextChangedEvent(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles NameText.TextChanged, DescrText.TextChanged
        ' Handles the name and description boxes. Edits made by the user enable OK and record an
        ' undo entry.
        If Not m_ignoreTextChangeEvent Then
            BtnOK.Enabled = True
            AddToUndoStack()
        End If
    End Sub

    Private Sub ExprTxt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExprTxt.TextChanged
        ' The Check button tracks whether ExprTxt has text. This runs even while changes are being
        ' ignored, so it also updates when EditConstraint fills the box.
        If ExprTxt.Text.Length > 0 Then
            Me.BtnCheckExp.Enabled = True
        Else
            Me.BtnCheckExp.Enabled = False
        End If

        AddToUndoStack()
    End Sub

    Protected Sub AddToUndoStack()
        ' After the first recorded change, the flag is set to True, so later edits in the same
        ' session push no further undo entries until EditConstraint clears it again.
        If Not m_ignoreTextChangeEvent Then
            Me.BtnOK.Enabled = True
            Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
            parent.UpdateUndoStack(m_constraint, UndoObject.UndoActionType.UNDOMODIFY)
            m_ignoreTextChangeEvent = True
        End If
    End Sub

    Private Sub MaximizeBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaximizeBtn.CheckedChanged, MinimizeBtn.CheckedChanged
        AddToUndoStack()
    End Sub

    Protected Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' Save runs before EndEdit, and OK is disabled so that SaveEditorChanges sees nothing left
        ' to save.
        Try
            Me.Save()
            Me.BtnOK.Enabled = False
            Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
            parent.EndEdit()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        CancelEdit()
    End Sub

    Protected Overridable Sub CancelEdit()
        Me.BtnOK.Enabled = False
        Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ' A constraint that was never saved is removed from the parent rather than simply closed.
        If Me.m_constraint.NewConstraint Then
            parent.DeleteConstraint(Me.m_constraint)
        Else
            parent.EndEdit()
        End If
    End Sub

    'Save unsaved changes
    Public Overridable Function SaveEditorChanges() As System.Windows.Forms.DialogResult
        Try
            ' A disabled OK button means no unsaved edits, so the method returns No without
            ' prompting.
            If Not Me.BtnOK.Enabled Then
                Return DialogResult.No
            End If

            'Ok button is enabled - need to save our changes
            Dim myStrings As New System.Resources.ResourceManager( _
                Me.MyStrings, _
                Me.GetType().Assembly)

            Dim responseVal As DialogResult = MessageBox.Show(myStrings.GetString("STR_CONFIRMSAVE"), _
                Application.ProductName, _
                MessageBoxButtons.YesNoCancel, _
                MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button1)

            ' Yes saves the changes. No discards them and also deletes a constraint that is still
            ' new. Cancel changes nothing and is returned so the caller can stop.
            If responseVal = DialogResult.Yes Then
                Me.Save()

            ElseIf responseVal = DialogResult.No Then
                If Me.m_constraint.NewConstraint Then
                    'If this is a new constraint, don't add it to the problem
                    Dim parent As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
                    parent.DeleteConstraint(Me.m_constraint)
                End If

            End If

            ' If an exception is caught, the function ends without a Return and yields
            ' DialogResult.None.
            Return responseVal

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Function


    Private Sub TreeView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        Try

            ' Only left clicks on a child node insert text; clicks on empty space or on either
            ' root node do nothing.
            If e.Button = MouseButtons.Left Then
                Dim node As TreeNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
                If node Is Nothing Then 'Clicked on white space below last node in tree.
                    Return

                ElseIf node Is Me.TreeView1.Nodes(0) Or node Is Me.TreeView1.Nodes(1) Then
                    Return

                    'Find out if this is a variable or response function
                ElseIf Me.TreeView1.Nodes(0).Nodes.Contains(node) Then
                    'Variable selected
                    Dim var As DecisionVariable = CType(node.Tag, DecisionVariable)
                    ' Membership in root 0's children decides that the Tag is a DecisionVariable;
                    ' root 1's children hold OutputVariable tags.
                    InsertTextInExpression(var.BracketedName)

                ElseIf Me.TreeView1.Nodes(1).Nodes.Contains(node) Then
                    'Response function selected
                    Dim var As OutputVariable = CType(node.Tag, OutputVariable)
                    InsertTextInExpression(var.BracketedName)

                End If
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown

    End Sub

    Private Sub KeyPadBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                 Handles BtnMult.Click, BtnDiv.Click, BtnPi.Click, BtnLE.Click, _
                BtnGE.Click, BtnEq.Click, BtnMinus.Click, BtnPlus.Click, BtnE.Click
        Dim btn As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
        ' Operator and constant buttons insert their caption with a space on each side, for
        ' example " + ".
        InsertTextInExpression(" " + btn.Text + " ")
    End Sub

    Private Sub KeyPadFunctionBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                 Handles BtnSin.Click, BtnCos.Click, BtnTan.Click, _
                 BtnSinh.Click, BtnCosh.Click, BtnTanh.Click, _
                 BtnAsin.Click, BtnAcos.Click, BtnAtan.Click, BtnAtan2.Click, _
                 BtnDtoR.Click, BtnRtoD.Click, _
                 BtnSqrt.Click, BtnLog.Click, BtnLog10.Click, BtnExp.Click, BtnAbs.Click, BtnMax.Click, _
                 BtnMin.Click, BtnPow.Click, BtnFloor.Click, BtnCeil.Click, BtnMod.Click, BtnRand.Click
        Dim btn As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
        ' Function buttons insert the caption and an opening parenthesis, for example " sin(",
        ' leaving the user to type the arguments and the closing parenthesis.
        InsertTextInExpression(" " + btn.Text + "(")
    End Sub

End Class
