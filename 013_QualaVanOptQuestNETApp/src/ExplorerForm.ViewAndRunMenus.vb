' Connects the main explorer window's tree, context menu, View and Run menus and toolbar to the
' editors, the optimization run and the loading of problems. Most user actions select a tree node
' and then call UpdateExplorer, which either brings up a form registered for that node or loads
' the node's Tag object into one of the shared editor forms. Any action that replaces or runs the
' problem first calls SaveEditorChanges so the active child form's pending edits reach the problem
' definition, and a Cancel there stops the action. The methods share m_CurrentNode,
' m_currentEditor, m_currentEditorObject, m_ProblemDefn and m_opt. EnableMenusAndToolbar switches
' the UI between the load, edit, optimize and initializing states around these operations.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Resources
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Windows.Forms.PaintEventArgs
Imports com.qualavan.optquest


#End Region

Partial Public Class ExplorerForm
    Inherits System.Windows.Forms.Form

#Region "Variables"


#Region "Methods"


#End Region

#End Region

#Region "Functions and Subroutines"

#Region "Solution Management"

    ''' <summary>Saves the current editor changes.</summary>
    ''' <param name="closeForm">Closes the current solution editor form if true.</param>
    Protected Function SaveEditorChanges(Optional ByVal closeForm As Boolean = True) As DialogResult
        ' Works on the MDI child the user is looking at, not on m_currentEditor. The result starts
        ' as Yes, so a form that gives no answer, such as the options form, counts as saved.
        Dim curEditor As Form = Me.ActiveMdiChild
        Dim result As DialogResult = DialogResult.Yes

        ' Save changes in variable and constraint lists
        SaveIncludeChanges()

        ' Dispatch is by concrete form type. Each editor's own SaveEditorChanges returns a
        ' DialogResult, where Cancel means the user backed out of the save.
        If TypeOf curEditor Is VariableForm Then
            result = CType(curEditor, VariableForm).SaveEditorChanges()
        ElseIf TypeOf curEditor Is ConstraintForm Then
            result = CType(curEditor, ConstraintForm).SaveEditorChanges()
        ElseIf TypeOf curEditor Is OptionsForm Then
            CType(curEditor, OptionsForm).SaveOptions()
        ElseIf TypeOf curEditor Is SolutionEditorForm Then
            result = CType(curEditor, SolutionEditorForm).SaveEditorChanges()
        Else
            ' Any other active child, including list forms, solution forms or no child at all, has
            ' no single-object editor, so Yes is returned at once and the tree refresh below is
            ' skipped.
            Return result
        End If

        ' Callers such as RunOptimization, NewOptFile and the Add menu handlers check for Cancel
        ' and abandon their action.
        If result = DialogResult.Cancel Then
            Return result
        End If

        ' m_currentEditorObject is the object UpdateExplorer loaded into the editor, so the
        ' refresh updates the node and list row the user just edited.
        If closeForm Then
            If m_currentEditorObject IsNot Nothing Then
                ' A collection means several variables were edited together, so each one's tree
                ' node and list-view row is refreshed on its own.
                If TypeOf m_currentEditorObject Is DecisionVariableCollection Then
                    For Each dv As DecisionVariable In CType(m_currentEditorObject, DecisionVariableCollection)
                        UpdateObjectInTree(dv)
                        UpdateObjectInListView(dv)
                    Next
                Else
                    UpdateObjectInTree(m_currentEditorObject)
                    UpdateObjectInListView(m_currentEditorObject)
                End If
            End If

            Return result
        End If


    End Function

    ''' <summary>Saves the changes from the variable and constraint lists.</summary>
    Public Sub SaveIncludeChanges()
        Dim curEditor As Form
        Dim saveVars As Boolean = False
        Dim saveOutputs As Boolean = False

        ' Only the variable and output list forms report whether their include flags changed. The
        ' constraint, objective and suggestion lists are called just for their side effect.
        curEditor = Me.ActiveMdiChild
        If TypeOf curEditor Is VariableListForm Then
            saveVars = CType(curEditor, VariableListForm).UpdateIncludes
        ElseIf TypeOf curEditor Is OutputVariableListForm Then
            saveOutputs = CType(curEditor, OutputVariableListForm).UpdateIncludes
        ElseIf TypeOf curEditor Is ConstraintListForm Then
            CType(curEditor, ConstraintListForm).UpdateIncludes()
        ElseIf TypeOf curEditor Is ObjectiveListForm Then
            CType(curEditor, ObjectiveListForm).UpdateIncludes()
        ElseIf TypeOf curEditor Is SuggestedSolutionsForm Then
            CType(curEditor, SuggestedSolutionsForm).UpdateIncludes()
        End If
        ' If active inputs were changed, revalidate opt file.
        If saveVars = True Or saveOutputs = True Then
            ' Revalidation runs only when active inputs or outputs changed. For example, unticking
            ' a variable in the variable list sets saveVars and triggers ValidateProblem, while
            ' the same kind of change in the constraint list does not.
            m_ProblemDefn.ValidateProblem()
        End If
    End Sub

#End Region

#Region "Explorer Context Menu Events"

    ''' <summary>Selects the current node when the user right clicks to display the context menu.</summary>
    Protected Sub TreeView1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles TreeView1.MouseDown

        ' Right-clicking selects the node under the pointer before the context menu opens. That
        ' way AssignPopups and the menu handlers act on the clicked node rather than on the one
        ' selected before.
        If e.Button = MouseButtons.Right Then
            Dim clickedNode As System.Windows.Forms.TreeNode

            'Select the clicked node
            clickedNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
            SelectNodeInTree(clickedNode)

            UpdateExplorer()


        End If

    End Sub

    ''' <summary>Updates the explorer and display the corresponding editor or form.</summary>
    Protected Sub UpdateExplorer()
        ' Brings the form that belongs to m_CurrentNode to the front. A node registered in
        ' m_Explorer with its own form shows that form; any other node has its Tag object loaded
        ' into the matching shared editor.
        Dim curEditor As System.Windows.Forms.Form


        ' Do not continue if explorer not created
        If m_Explorer Is Nothing Then
            Exit Sub
        End If

        ' See if a current node is selected
        If m_CurrentNode Is Nothing Then
            ' When no node has been recorded yet, the tree's own selection is used instead.
            m_CurrentNode = TreeView1.SelectedNode
            ' Do not continue without a selected node
            If m_CurrentNode Is Nothing Then
                Exit Sub
            End If
        End If

        Try
            curEditor = m_currentEditor
            ' The editor state is cleared first, so every early exit below leaves m_currentEditor
            ' and m_currentEditorObject as Nothing. SaveEditorChanges then has nothing to refresh.
            m_currentEditorObject = Nothing
            m_currentEditor = Nothing

            ' See if there is an associated form
            For Each node As ExplorerNode In m_Explorer
                If m_CurrentNode Is node.Node Then
                    If node.NodeForm IsNot Nothing Then
                        ' FormDisplayed records whether Show has already been called. An open form
                        ' is only raised, while the first display shows the form under a wait
                        ' cursor and sets the flag.
                        If node.FormDisplayed Then
                            ' Solution and efficient-frontier forms keep their Enabled state
                            ' during a run, while every other node form is disabled while
                            ' OptInProgress is true. The empty Then branch is what skips those two
                            ' types.
                            If TypeOf node.NodeForm Is SolutionForm Or TypeOf node.NodeForm Is EfficientFrontierForm Then
                            Else
                                node.NodeForm.Enabled = Not OptInProgress
                            End If
                            node.NodeForm.BringToFront()
                        Else
                            Me.Cursor = Cursors.WaitCursor
                            node.NodeForm.Show()
                            If TypeOf node.NodeForm Is SolutionForm Or TypeOf node.NodeForm Is EfficientFrontierForm Then
                            Else
                                node.NodeForm.Enabled = Not OptInProgress
                            End If
                            node.NodeForm.BringToFront()
                            node.FormDisplayed = True
                            Me.Cursor = Cursors.Default
                        End If
                        Exit Sub
                    End If

                End If
            Next

            ' Get object for selected node
            m_currentEditorObject = m_CurrentNode.Tag
            ' Get the corresponding editor's form
            If TypeOf m_currentEditorObject Is DecisionVariable Then
                Dim decVar As DecisionVariable = CType(m_currentEditorObject, DecisionVariable)

                ' A variable whose AllowInclude is false gets no editor, and the method exits with
                ' no editor set.
                If decVar.AllowInclude Then
                    m_VariableEditor.EditVariable(decVar)
                    m_currentEditor = m_VariableEditor
                Else
                    m_currentEditor = Nothing
                    Exit Sub
                End If
            ElseIf TypeOf m_currentEditorObject Is OutputVariable Then
                ' Output variables have no editor, so selecting one only clears the editor state.
                m_currentEditor = Nothing
                Exit Sub
            ElseIf TypeOf m_currentEditorObject Is Constraint Then
                ' The constraint, objective and solution editors also receive m_ProblemDefn. Each
                ' kind has one shared editor form that is reloaded with the newly selected object.
                m_ConstraintEditor.EditConstraint(CType(m_currentEditorObject, Constraint), m_ProblemDefn)
                m_currentEditor = m_ConstraintEditor
            ElseIf TypeOf m_currentEditorObject Is Objective Then
                m_ObjectiveEditor.EditObjective(CType(m_currentEditorObject, Objective), m_ProblemDefn)
                m_currentEditor = m_ObjectiveEditor
            ElseIf TypeOf m_currentEditorObject Is SuggestedSolution Then
                m_SolutionEditor.EditSolution(CType(m_currentEditorObject, SuggestedSolution), m_ProblemDefn)
                m_currentEditor = m_SolutionEditor
            Else
                ' Category nodes without a registered form, and nodes with an unknown or empty
                ' Tag, open nothing.
                m_currentEditor = Nothing
                Exit Sub
            End If

            ' The editor is disabled instead of hidden while an optimization is in progress, so
            ' its contents stay visible but cannot be changed.
            Me.Cursor = Cursors.WaitCursor
            m_currentEditor.Show()
            m_currentEditor.Enabled = Not OptInProgress
            m_currentEditor.BringToFront()

        Catch ex As Exception
            ' Errors are shown to the user and not passed back to the event that triggered the
            ' update.
            OptQuestEx.ShowException(ex)
        Finally

            ' A Finally block also runs after Exit Sub inside the Try, so the cursor reset and the
            ' undo button sync happen on every path that reaches the Try, including the early
            ' exits above.
            Me.Cursor = Cursors.Default

            ' The undo button is enabled only while m_undoStack holds at least one entry.
            Dim buttonNum As Integer = ToolBarMain.Buttons.IndexOf(UndoButton)
            Dim btn As ToolBarButton = ToolBarMain.Buttons(buttonNum)
            If m_undoStack.Count > 0 Then
                btn.Enabled = True
            Else
                btn.Enabled = False
            End If
        End Try

    End Sub

    ''' <summary>Calls the procedure which adds option to the explorer tree.</summary>
    Protected Sub TreeContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TreeContextMenu.Popup

        ' The menu is rebuilt each time it opens, so its items always match the node that is
        ' current at that moment.
        AssignPopups()

    End Sub

    ''' <summary>Adds options to explorer tree.</summary>
    Protected Overridable Sub AssignPopups()

        'Don't draw pop-up menu if pop-up has no parent node
        Try
            ' With no current node the method returns before Clear, so the menu is left as it is.
            If m_CurrentNode Is Nothing Then
                Exit Sub
            End If

            'Clear the context menu
            Me.TreeContextMenu.MenuItems.Clear()

            'What menus to show
            If m_CurrentNode Is m_Explorer(m_VariablesNodeIndex).Node Or
                m_Explorer(m_VariablesNodeIndex).Node.Nodes.Contains(m_CurrentNode) Or
                m_CurrentNode Is m_Explorer(m_OutputsNodeIndex).Node Or
                m_Explorer(m_OutputsNodeIndex).Node.Nodes.Contains(m_CurrentNode) Then

                ' Variable and output headers and their direct children get only Expand or
                ' Collapse, and only if they have children. For example, a collapsed variables
                ' header with three children offers just Expand. These nodes never get Add New or
                ' Delete.
                If m_CurrentNode.Nodes.Count > 0 Then
                    If m_CurrentNode.IsExpanded Then
                        Me.TreeContextMenu.MenuItems.Add(Me.MenuItemCollapse)
                    Else
                        Me.TreeContextMenu.MenuItems.Add(Me.MenuItemExpand)
                    End If
                End If
                Return

            ElseIf m_CurrentNode Is m_Explorer(m_ConstraintsNodeIndex).Node _
                Or m_CurrentNode Is m_Explorer(m_ObjectivesNodeIndex).Node _
                Or m_CurrentNode Is m_Explorer(m_SuggestionsNodeIndex).Node Then
                ' The constraint, objective and suggestion headers offer Expand or Collapse plus
                ' Add New.
                If m_CurrentNode.Nodes.Count > 0 Then
                    If m_CurrentNode.IsExpanded Then
                        Me.TreeContextMenu.MenuItems.Add(Me.MenuItemCollapse)
                    Else
                        Me.TreeContextMenu.MenuItems.Add(Me.MenuItemExpand)
                    End If
                End If
                Me.TreeContextMenu.MenuItems.Add(Me.MenuItemAddNew)
                Return
            ElseIf m_CurrentNode Is m_Explorer(m_OptionsNodeIndex).Node Then
                ' The options node gets an empty menu.
                Return
            ElseIf m_Explorer(m_ConstraintsNodeIndex).Node.Nodes.Contains(m_CurrentNode) Or
                    m_Explorer(m_ObjectivesNodeIndex).Node.Nodes.Contains(m_CurrentNode) Or
                    m_Explorer(m_SuggestionsNodeIndex).Node.Nodes.Contains(m_CurrentNode) Then
                ' Contains checks direct children only, so an individual constraint, objective or
                ' suggestion gets only Delete.
                Me.TreeContextMenu.MenuItems.Add(Me.MenuItemDelete)
                Return
            Else
                ' Every remaining node, such as solution nodes, gets Expand or Collapse only when
                ' it has children.
                If m_CurrentNode.Nodes.Count > 0 Then
                    If m_CurrentNode.IsExpanded Then
                        Me.TreeContextMenu.MenuItems.Add(Me.MenuItemCollapse)
                    Else
                        Me.TreeContextMenu.MenuItems.Add(Me.MenuItemExpand)
                    End If
                End If
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>Expands the selected node of the tree.</summary>
    Protected Sub MenuItemExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuItemExpand.Click
        ' Acts on m_CurrentNode, which the right-click handler set before the menu opened.
        m_CurrentNode.Expand()
    End Sub

    ''' <summary>Collapses the selected node of the tree.</summary>
    Protected Sub MenuItemCollapse_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuItemCollapse.Click
        m_CurrentNode.Collapse()
    End Sub

    ''' <summary>Adds a new solution element to to the tree.</summary>
    Protected Sub MenuItemAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAddNew.Click
        ' AssignPopups never offers Add New on the variables header, and this branch also ignores
        ' it here.
        If m_CurrentNode Is m_Explorer(m_VariablesNodeIndex).Node Then
            Exit Sub
        ElseIf m_CurrentNode Is m_Explorer(m_ConstraintsNodeIndex).Node Then
            AddNewConstraint()
        ElseIf m_CurrentNode Is m_Explorer(m_ObjectivesNodeIndex).Node Then
            AddNewObjective()
        ElseIf m_CurrentNode Is m_Explorer(m_SuggestionsNodeIndex).Node Then
            AddNewSuggestedSolution()
        End If
    End Sub

    ''' <summary>Deletes a corresponding tree item.</summary>
    Protected Sub MenuItemDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuItemDelete.Click

        Try
            ' The kind of item to delete comes from which header the node sits under, and the
            ' node's Tag is cast to that type. A Tag of another type throws InvalidCastException,
            ' which is caught below.
            If m_Explorer(m_ConstraintsNodeIndex).Node.Nodes.Contains(m_CurrentNode) Then
                DeleteConstraint(CType(m_CurrentNode.Tag, Constraint))
            ElseIf m_Explorer(m_ObjectivesNodeIndex).Node.Nodes.Contains(m_CurrentNode) Then
                DeleteObjective(CType(m_CurrentNode.Tag, Objective))
            ElseIf m_Explorer(m_SuggestionsNodeIndex).Node.Nodes.Contains(m_CurrentNode) Then
                DeleteSuggestedSolution(CType(m_CurrentNode.Tag, SuggestedSolution))
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>Adds a variable item in the tree if there is no other pending action.</summary>
    Protected Sub MenuAddDecVar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If SaveEditorChanges() = DialogResult.Cancel Then
            Exit Sub
        End If
    End Sub

    ''' <summary>Adds a constraint item in the tree if there is no other pending action.</summary>
    Protected Sub MenuAddConstraint_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuAddConstraint.Click
        ' Pending edits are saved first, and a Cancel from the active editor abandons the add.
        If SaveEditorChanges() = DialogResult.Cancel Then
            Exit Sub
        End If
        AddNewConstraint()
    End Sub

    ''' <summary>Adds an objective item in the tree if there is no other pending action.</summary>
    Protected Sub MenuAddObjective_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuAddObjective.Click
        If SaveEditorChanges() = DialogResult.Cancel Then
            Exit Sub
        End If
        AddNewObjective()
    End Sub

#End Region

#Region "Explorer Main Menu Events"


    ''' <summary>
    ''' Each View item selects a category header and lets UpdateExplorer show that header's
    ''' registered form, if it has one.
    ''' </summary>
    Protected Sub MenuVeiwDecVars_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuVeiwDecVars.Click
        SelectNodeInTree(m_Explorer(m_VariablesNodeIndex).Node)
        UpdateExplorer()
    End Sub

    Private Sub MenuViewOutVars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MenuViewOutVars.Click
        SelectNodeInTree(m_Explorer(m_OutputsNodeIndex).Node)
        UpdateExplorer()
    End Sub

    Protected Sub MenuViewConstraints_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuViewConstraints.Click
        SelectNodeInTree(m_Explorer(m_ConstraintsNodeIndex).Node)
        UpdateExplorer()
    End Sub

    Protected Sub MenuViewObjectives_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuViewObjectives.Click
        SelectNodeInTree(m_Explorer(m_ObjectivesNodeIndex).Node)
        UpdateExplorer()
    End Sub

    Protected Sub MenuViewOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuViewOptions.Click
        SelectNodeInTree(m_Explorer(m_OptionsNodeIndex).Node)
        UpdateExplorer()
    End Sub

    Protected Sub MenuViewSolutions_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuViewSolutions.Click
        ' A negative index means no solutions node exists, so there is nothing to select.
        If m_SolutionsNodeIndex < 0 Then Exit Sub
        SelectNodeInTree(m_Explorer(m_SolutionsNodeIndex).Node)
        UpdateExplorer()
    End Sub

    Protected Sub MenuStartOpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuStartOpt.Click
        RunOptimization()
    End Sub

    Private Sub MenuStartAdvOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MenuStartAdvOpt.Click
        ' The advanced run is started through the form attached to the advanced-optimization node,
        ' and only when that node exists.
        If m_AdvOptNodeIndex > -1 Then
            CType(m_Explorer(m_AdvOptNodeIndex).NodeForm, AdvancedOptimizationForm).RunAdvanced()
        End If
    End Sub

    Private Sub MenuStopOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStopOpt.Click
        StopOptimization()
    End Sub


    Private Sub MenuHelpTopics_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MenuHelpTopics.Click
        ShowHelp()
    End Sub

#End Region

#Region "Toolbar Events"

    ''' <summary>
    ''' The clicked button is found by comparing its index with the index of each known button. A
    ''' button that matches none of them does nothing.
    ''' </summary>
    Protected Sub ToolBarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
        Handles ToolBarMain.ButtonClick
        Dim i As Int32

        i = ToolBarMain.Buttons.IndexOf(e.Button)
        If i = ToolBarMain.Buttons.IndexOf(Me.NewButton) Then
            NewOptFile()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.OpenButton) Then
            SelectOptFile()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.SaveButton) Then
            SaveOptFile()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.CutButton) Then
            Cut()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.CopyButton) Then
            Copy()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.PasteButton) Then
            Paste()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.UndoButton) Then
            Undo()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.StartOptButton) Then
            RunOptimization()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.AdvOptButton) Then
            ' Uses the same guard as the Run menu: without an advanced-optimization node the
            ' button does nothing.
            If m_AdvOptNodeIndex > -1 Then
                CType(m_Explorer(m_AdvOptNodeIndex).NodeForm, AdvancedOptimizationForm).RunAdvanced()
            End If
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.StopOptButton) Then
            StopOptimization()
        ElseIf i = ToolBarMain.Buttons.IndexOf(Me.HelpBarButton) Then
            ShowHelp()
        End If

    End Sub

#End Region

#Region "Other Main Functions"


    Public Sub RunOptimization()
        ' The resource manager is created before the Try so the COptQuestException handler can
        ' also read the error caption.
        Dim rm As New ResourceManager(MyStrings, Me.GetType().Assembly)
        Try

            If m_ProblemDefn Is Nothing Then
                Exit Sub
            Else
                ' The UI switches to the optimize state before any check. Because the Finally
                ' always restores EXP_EDIT, every exit path returns the UI to editing, even the
                ' one where the problem is missing.
                EnableMenusAndToolbar(ExplorerState.EXP_OPTIMIZE)
            End If

            If m_opt Is Nothing Then
            Else
                ' A run that is still going blocks a new one. A run that has already finished asks
                ' the user before starting again, and No keeps the old results.
                If m_opt.OptimizationRunning Then
                    MessageBox.Show(rm.GetString("STR_OPTINPROGRESS"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    If m_opt.Optimized Then
                        If MessageBox.Show(rm.GetString("STR_RERUNOPT"), "", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No _
                        Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The steps must run in this order: save edits, validate, close the old log, create
            ' the Optimization, add its node, call Setup, add an optional frontier node, call Run,
            ' then add the post-optimization node.
            If SaveEditorChanges() = DialogResult.Cancel Then Exit Sub
            'If we don't have a valid problem, don't optimize
            If Not ValidProblem() Then
                Exit Sub
            End If
            ' The previous optimization's log file is closed before m_opt is replaced.
            If m_opt IsNot Nothing Then
                m_opt.CloseLogFile()
            End If
            m_opt = New Optimization(m_ProblemDefn, m_simIF)
            'Add optimization node to explorer tree
            AddOptimizationNode()
            'Setup optimizer
            m_opt.Setup()

            ' The frontier node is added after Setup and before Run. ValidProblem has already
            ' required iteration-count stopping in this case.
            If m_ProblemDefn.VaryingBoundsConstraint IsNot Nothing Then
                ' If we have a varying bounds constraint create node for efficient frontier.
                AddEfficientFrontiernNode()
            End If
            'Run the optimzation
            m_opt.Run()
            'Add output node and call post-processing form if necessary
            AddPostOptimizationNode(m_opt)

        Catch optEx As COptQuestException
            ' Optimizer exceptions are caught before the general handler so their Description can
            ' be shown directly. The Catch clauses are tried in order, so moving the general one
            ' first would hide this case.
            MessageBox.Show(optEx.Description, rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            EnableMenusAndToolbar(ExplorerState.EXP_EDIT)
        End Try
    End Sub
    Private Sub StopOptimization()
        Dim rm As System.Resources.ResourceManager
        ' Stopping only sets UserStoppedOpt on m_opt after the user confirms. Nothing is asked
        ' when no optimization is in progress.
        If OptInProgress Then
            rm = New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            If MessageBox.Show(rm.GetString("STR_STOPOPT"), "", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                m_opt.UserStoppedOpt = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every check runs and shows its own message instead of stopping at the first failure. For
    ''' example, a problem with no variables and no active objective produces two messages and
    ''' returns False.
    ''' </summary>
    Protected Function ValidProblem() As Boolean
        Dim isValid As Boolean
        Dim rm As ResourceManager

        Try
            isValid = True
            rm = New ResourceManager(MyStrings, Me.GetType().Assembly)
            'Verify a valid problem
            If m_ProblemDefn.VariableCount() = 0 Then
                MessageBox.Show(rm.GetString("STR_NOVARIABLES"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            If Not m_ProblemDefn.ValidVariables Then
                MessageBox.Show(rm.GetString("STR_BADVARIABLE"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            If m_ProblemDefn.AllFixedValueVariables Then
                MessageBox.Show(rm.GetString("STR_NOSOLUTION"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            If Not m_ProblemDefn.ValidConstraints Then
                MessageBox.Show(rm.GetString("STR_BADCONSTRAINT"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            ' Objective validity is checked only when an active objective exists, so a missing
            ' objective produces one message, not two.
            If m_ProblemDefn.ActiveObjective Is Nothing Then
                MessageBox.Show(rm.GetString("STR_NOOBJECTIVE"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            ElseIf Not m_ProblemDefn.ValidObjective Then
                MessageBox.Show(rm.GetString("STR_BADOBJECTIVE"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            If Not m_ProblemDefn.ValidOptions Then
                MessageBox.Show(rm.GetString("STR_BADOPTIONS"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            If Not m_ProblemDefn.ValidUserSolutions Then
                MessageBox.Show(rm.GetString("STR_BADUSERSOLUTION"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If
            ' Invalid and infeasible user solutions share the same message key.
            If Not m_ProblemDefn.FeasibleUserSolutions Then
                MessageBox.Show(rm.GetString("STR_BADUSERSOLUTION"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
                isValid = False
            End If

            ' If our defined problem has a varying bounds constraint, verify stopping criteria is iteration count.
            If m_ProblemDefn.VaryingBoundsConstraint IsNot Nothing Then
                If Not m_ProblemDefn.Options.IterationCountStop Then
                    MessageBox.Show(rm.GetString("STR_ERRVARBOUNDS"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, _
                          MessageBoxIcon.Error)
                    isValid = False
                End If
            End If
            Return isValid

        Catch ex As Exception
            OptQuestEx.ShowException(ex)

        End Try


    End Function

    ''' <summary>Creates a new, empty problem from the current model.</summary>
    Protected Sub NewOptFile()
        Dim endTime As DateTime
        Dim rm As ResourceManager
        Dim curTime As DateTime
        Dim startTime As DateTime

        Try
            rm = New ResourceManager(MyStrings, Me.GetType().Assembly)
            ' A new problem cannot be created while an optimization is running.
            If OptInProgress Then
                MessageBox.Show(rm.GetString("STR_OPTINPROGRESS"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' m_opt is cleared before the save prompt, so a Cancel at that prompt returns with the
            ' previous optimization already released.
            If m_opt IsNot Nothing Then
                m_opt.CloseLogFile()
            End If
            m_opt = Nothing
            If SaveEditorChanges() = DialogResult.Cancel Then Exit Sub
            SaveOptFileChanges()

            ' The tree is hidden while the problem is rebuilt. A fresh ProblemDefinition and undo
            ' stack replace the old ones, and the new undo stack is bound to UndoContextMenu.
            EnableMenusAndToolbar(ExplorerState.EXP_LOADPROBLEM)
            TreeView1.Visible = False
            m_ProblemDefn = New ProblemDefinition()
            m_undoStack = New UndoObjectCollection(UndoContextMenu)
            CurrentFile = rm.GetString("STR_NEWFILENAME")

            ' Show the loading form for at least two seconds
            startTime = DateTime.Now
            ' The loading form stays up for at least two seconds. If loading takes 0.5 s, the wait
            ' loop below pumps messages for about 1.5 s more; if it takes 3 s, the loop ends at
            ' once.
            endTime = startTime.AddSeconds(2)
            m_LoadFileForm = New LoadingFileForm(Me, CurrentFile)
            m_LoadFileForm.Show()
            ' DoEvents lets the loading form paint before the blocking work starts.
            Application.DoEvents()

            RemoveSolutions()
            ' The simulation interface gets the new definition before Init. LoadFailed is checked
            ' after Init and again after LoadModelData, and either failure leads back to the
            ' start-up form.
            m_simIF.ProblemDefn = m_ProblemDefn
            m_simIF.Init()
            If Not m_ProblemDefn.LoadFailed Then
                m_simIF.LoadModelData()
                curTime = DateTime.Now
                Do While DateTime.Compare(curTime, endTime) < 0
                    Application.DoEvents()
                    curTime = DateTime.Now
                Loop
                If Not m_ProblemDefn.LoadFailed Then
                    DisplayProblem()
                    m_LoadFileForm.Close()
                    m_LoadFileForm = Nothing
                    ' The window title becomes the product name followed by the file name in
                    ' brackets.
                    Me.Text = Application.ProductName
                    Me.Text = Me.Text & "  [" & CurrentFile & "]"
                    TreeView1.Visible = True
                    EnableMenusAndToolbar(ExplorerState.EXP_EDIT)
                    OptQuestEx.ShowDebug = False
                Else
                    ' After a failed model-data load the modified status is cleared before the
                    ' start-up form is shown again in the initializing state.
                    m_LoadFileForm.Close()
                    m_LoadFileForm = Nothing
                    EnableMenusAndToolbar(ExplorerState.EXP_INITIALIZING)
                    m_ProblemDefn.ClearModifiedStatus()
                    m_StartUpForm = New StartUpForm(Me)
                    m_StartUpForm.Show()
                End If
            Else
                m_LoadFileForm.Close()
                m_LoadFileForm = Nothing
                EnableMenusAndToolbar(ExplorerState.EXP_INITIALIZING)
                m_StartUpForm = New StartUpForm(Me)
                m_StartUpForm.Show()
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>Creates or loads a problem once the start up form is done.</summary>
    Public Sub StartupComplete()
        Try
            ' The start-up form's choice decides between a new problem and loading the path it
            ' collected.
            If m_StartUpForm.CreateNewFile Then
                NewOptFile()
            Else
                LoadOptFile(m_StartUpForm.FilePath)
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>Lets the user choose an opt file and loads it.</summary>
    Protected Sub SelectOptFile()
        Dim openDialog As OpenFileDialog

        ' Editor changes and file changes are saved before the dialog opens, and a Cancel from the
        ' editor stops the open.
        If SaveEditorChanges() = DialogResult.Cancel Then Exit Sub
        SaveOptFileChanges()

        openDialog = New OpenFileDialog()
        openDialog.Filter = "opt files (*.opt)|*.opt|All files (*.*)|*.*"
        Try
            If openDialog.ShowDialog() = DialogResult.OK Then
                LoadOptFile(openDialog.FileName)
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>Loads a problem from the given opt file.</summary>
    Protected Sub LoadOptFile(ByVal filePath As String)
        Dim endTime As DateTime
        Dim curTime As DateTime
        Dim startTime As DateTime
        Dim rm As ResourceManager

        Try
            ' Any previous optimization's log is closed, and the optimization is dropped before a
            ' different problem is loaded.
            If m_opt IsNot Nothing Then
                m_opt.CloseLogFile()
            End If
            m_opt = Nothing
            ' The start-up form is closed, and messages are pumped so it disappears before loading
            ' starts.
            If m_StartUpForm IsNot Nothing Then
                m_StartUpForm.Close()
                Application.DoEvents()
            End If

            EnableMenusAndToolbar(ExplorerState.EXP_LOADPROBLEM)
            TreeView1.Visible = False
            ' The process's current directory moves to the file's folder, so relative paths
            ' resolved later start from there. An empty path leaves the directory unchanged.
            If Not String.IsNullOrEmpty(filePath) Then
                Directory.SetCurrentDirectory(Path.GetDirectoryName(filePath))
            End If

            ' Show the loading form for at least two seconds
            startTime = DateTime.Now
            endTime = startTime.AddSeconds(2)
            m_LoadFileForm = New LoadingFileForm(Me, filePath)
            m_LoadFileForm.Show()
            Application.DoEvents()

            RemoveSolutions()
            ' The two-second minimum display time works as in NewOptFile: the busy loop below only
            ' waits out whatever time the load itself did not use.
            LoadProblemFromFile(filePath)
            curTime = DateTime.Now
            Do While DateTime.Compare(curTime, endTime) < 0
                Application.DoEvents()
                curTime = DateTime.Now
            Loop

            ' Success or failure is read from m_ProblemDefn's LoadFailed after the load.
            If Not m_ProblemDefn.LoadFailed Then
                DisplayProblem()
                m_LoadFileForm.Close()
                m_LoadFileForm = Nothing
                rm = New ResourceManager(MyStrings, Me.GetType().Assembly)
                ' The title uses CurrentFile and not filePath.
                Me.Text = Application.ProductName & "  [" & CurrentFile & "]"
                TreeView1.Visible = True
                EnableMenusAndToolbar(ExplorerState.EXP_EDIT)
            Else
                ' A failed load returns to the start-up form in the initializing state, the same
                ' as a failed new-file creation.
                m_LoadFileForm.Close()
                m_LoadFileForm = Nothing
                EnableMenusAndToolbar(ExplorerState.EXP_INITIALIZING)
                m_StartUpForm = New StartUpForm(Me)
                m_StartUpForm.Show()
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#End Region


#End Region

End Class
