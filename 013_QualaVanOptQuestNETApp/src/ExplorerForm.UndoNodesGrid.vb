' Extends the explorer form with undo handling, guarded tree selection and a mode enum, and
' defines an explorer node record, its typed collection and shared helpers for C1 TrueDBGrid
' controls. Callers pass an object and action to UpdateUndoStack, which pushes it onto m_undoStack
' and enables the toolbar Undo button only while the stack has entries. The numbered undo menu
' items pop an entry and hand it to Undo. Undo either re-adds a deleted object to m_ProblemDefn or
' restores a modified one from its snapshot, then refreshes the tree, the list view and any editor
' showing that object. The grid helpers size a grid from its row count and visible column widths,
' within maximums the caller supplies, and print or export it.
Partial Public Class ExplorerForm
    Inherits System.Windows.Forms.Form

    'Explorer

    'Editor Forms

    'TreeView

    Protected Sub Undo(ByVal undoObj As UndoObject)
        ' Dispatches on the action and on the runtime type of undoObj.Data, where Data is the live
        ' object and Snapshot the saved copy; any exception is reported through ShowException
        ' instead of propagating.
        Try
            ' An undo entry of Nothing makes the whole call a no-op.
            If undoObj Is Nothing Then Return
            ' Undoing a delete re-adds the very object that was removed, and no snapshot is used.
            If undoObj.UndoAction = UndoObject.UndoActionType.UNDODELETE Then
                If TypeOf undoObj.Data Is Constraint Then
                    Dim cons As Constraint
                    cons = CType(undoObj.Data, Constraint)
                    ' The constraint is restored to the model first and then to the tree and list
                    ' view, so all three show it again.
                    m_ProblemDefn.Constraints.Add(cons)
                    AddObjectToTree(cons)
                    AddObjectToListView(cons)
                ElseIf TypeOf undoObj.Data Is Objective Then
                    Dim obj As Objective
                    obj = CType(undoObj.Data, Objective)
                    m_ProblemDefn.Objectives.Add(obj)
                    AddObjectToTree(obj)
                    AddObjectToListView(obj)
                ElseIf TypeOf undoObj.Data Is SuggestedSolution Then
                    Dim sug As SuggestedSolution
                    sug = CType(undoObj.Data, SuggestedSolution)
                    ' A restored suggested solution gets no tree or list view entry here; it is
                    ' only added to the model, and the suggestions form is refreshed only when its
                    ' node is the current one.
                    m_ProblemDefn.SuggestedSolutions.Add(sug)
                    'Read from the current saved node
                    If m_CurrentNode Is m_Explorer(m_SuggestionsNodeIndex).Node Then
                        CType(m_Explorer(m_SuggestionsNodeIndex).NodeForm, SuggestedSolutionsForm).UpdateSolution(sug)
                    End If
                End If
            Else
                ' Only UNDOMODIFY is handled besides UNDODELETE; any other action falls through
                ' with no effect.
                If undoObj.UndoAction = UndoObject.UndoActionType.UNDOMODIFY Then
                    If TypeOf undoObj.Data Is DecisionVariable Then
                        Dim var As DecisionVariable
                        var = CType(undoObj.Data, DecisionVariable)
                        ' SetEqual copies the snapshot's values into the existing instance instead
                        ' of replacing it, so the tree, list view and editor keep referring to the
                        ' same object.
                        var.SetEqual(CType(undoObj.Snapshot, DecisionVariable))
                        ' The editor is reloaded only when it currently shows this exact instance,
                        ' compared by reference.
                        If m_currentEditorObject Is var Then
                            m_VariableEditor.EditVariable(var)
                        End If
                    ElseIf TypeOf undoObj.Data Is DecisionVariableCollection Then
                        Dim varList, varListCopy As DecisionVariableCollection
                        varList = CType(undoObj.Data, DecisionVariableCollection)
                        varListCopy = CType(undoObj.Snapshot, DecisionVariableCollection)
                        Dim k As Integer
                        ' Live and snapshot variables are paired by position, and entries whose
                        ' VarID differs at the same index are skipped; for example, if index 2
                        ' holds id 7 in the list but id 9 in the snapshot, index 2 keeps its
                        ' current values.
                        For k = 0 To varList.Count - 1
                            If varList.Item(k).VarID = varListCopy.Item(k).VarID Then
                                varList.Item(k).SetEqual(varListCopy.Item(k))
                            End If
                        Next
                        If m_currentEditorObject Is varList Then
                            m_VariableEditor.EditVariableList(varList)
                        End If
                        Dim var As DecisionVariable
                        ' Every variable in the collection is refreshed in the tree and list view,
                        ' whether or not its values were restored.
                        For Each var In varList
                            UpdateObjectInTree(var)
                            UpdateObjectInListView(var)
                        Next
                    ElseIf TypeOf undoObj.Data Is Constraint Then
                        Dim cons As Constraint
                        cons = CType(undoObj.Data, Constraint)
                        ' If the constraint still belongs to the problem, its fields are restored
                        ' in place; if it was removed after the change, the snapshot object itself
                        ' is added back.
                        If m_ProblemDefn.ConstraintExists(cons) Then
                            cons.SetEqual(CType(undoObj.Snapshot, Constraint))
                            If m_currentEditorObject Is cons Then
                                m_ConstraintEditor.EditConstraint(cons, m_ProblemDefn)
                            End If
                        Else
                            cons = CType(undoObj.Snapshot, Constraint)
                            m_ProblemDefn.Constraints.Add(cons)
                            AddObjectToTree(cons)
                            AddObjectToListView(cons)
                        End If
                    ElseIf TypeOf undoObj.Data Is Objective Then
                        Dim obj As Objective
                        obj = CType(undoObj.Data, Objective)
                        ' Objectives follow the same restore-or-re-add rule as constraints.
                        If m_ProblemDefn.ObjectiveExists(obj) Then
                            obj.SetEqual(CType(undoObj.Snapshot, Objective))
                            If m_currentEditorObject Is obj Then
                                m_ObjectiveEditor.EditObjective(obj, m_ProblemDefn)
                            End If
                        Else
                            obj = CType(undoObj.Snapshot, Objective)
                            m_ProblemDefn.Objectives.Add(obj)
                            AddObjectToTree(obj)
                            AddObjectToListView(obj)
                        End If

                    ElseIf TypeOf undoObj.Data Is SuggestedSolution Then
                        Dim sol As SuggestedSolution
                        sol = CType(undoObj.Data, SuggestedSolution)
                        ' Unlike the delete path above, a solution re-added here also gets tree
                        ' and list view entries.
                        If m_ProblemDefn.SuggestedSolutionExists(sol) Then
                            sol.SetEqual(CType(undoObj.Snapshot, SuggestedSolution))
                            If m_currentEditorObject Is sol Then
                                m_SolutionEditor.EditSolution(sol, m_ProblemDefn)
                            End If
                        Else
                            sol = CType(undoObj.Snapshot, SuggestedSolution)
                            m_ProblemDefn.SuggestedSolutions.Add(sol)
                            AddObjectToTree(sol)
                            AddObjectToListView(sol)
                        End If
                    End If
                    ' These refreshes run after every UNDOMODIFY branch and update how the Data
                    ' object is shown.
                    UpdateObjectInTree(undoObj.Data)
                    UpdateObjectInListView(undoObj.Data)
                End If
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Undo menu items 2 to 10 each pass their own number to m_undoStack.Pop to choose the entry to
    ''' undo, and the result goes straight to Undo, which tolerates Nothing.
    ''' </summary>
    Private Sub UndoItem2_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem2.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(2)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem3_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem3.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(3)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem4_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem4.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(4)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem5_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem5.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(5)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem6_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem6.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(6)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem7_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem7.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(7)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem8_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem8.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(8)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem9_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem9.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(9)
        Undo(undoObj)
    End Sub

    Private Sub UndoItem10_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles UndoItem10.Click
        Dim undoObj As UndoObject
        undoObj = m_undoStack.Pop(10)
        Undo(undoObj)
    End Sub


    ''' <summary>
    ''' Records an undoable change and then refreshes the toolbar Undo button.
    ''' </summary>
    Public Sub UpdateUndoStack(ByVal obj As Object, ByVal action As UndoObject.UndoActionType)
        Try
            ' Only the five editable model types are pushed; any other object leaves the stack
            ' unchanged but still refreshes the button state below.
            If TypeOf obj Is DecisionVariable Or _
               TypeOf obj Is DecisionVariableCollection Or _
               TypeOf obj Is Constraint Or _
               TypeOf obj Is Objective Or _
               TypeOf obj Is SuggestedSolution Then
                m_undoStack.Push(obj, action)

            End If
            ' The button is found by its index in the toolbar's collection, and its Enabled flag
            ' follows whether the stack holds any entry.
            Dim ind As Integer = ToolBarMain.Buttons.IndexOf(UndoButton)
            If m_undoStack.Count > 0 Then
                ToolBarMain.Buttons(ind).Enabled = True
            Else
                ToolBarMain.Buttons(ind).Enabled = False
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While a node is being deleted, selection changes are blocked; otherwise the current editor's
    ''' pending changes are offered for saving before the new node is selected.
    ''' </summary>
    Private Sub TreeView1_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        Try
            If m_deletingTreeNode = True Then
                e.Cancel = True
                Exit Sub
            End If

            Dim ret As DialogResult
            ' A Cancel answer keeps the old node selected so the editor stays open; any other
            ' result lets the selection proceed.
            ret = SaveEditorChanges(True)
            If ret = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
            End If

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ' node form state machine
    Enum ExplorerState
        EXP_INITIALIZING
        EXP_LOADPROBLEM
        EXP_EDIT
        EXP_OPTIMIZE
        ''' <summary>
        ''' The first four names take the values 0 to 3, and the last three are aliases of those
        ''' values; for example, EXP_OPTIMIZING equals EXP_OPTIMIZE (3), so comparisons cannot tell
        ''' the two apart.
        ''' </summary>
        EXP_BASESIMLOADING = EXP_LOADPROBLEM
        EXP_BASESIMLOADED = EXP_EDIT
        EXP_OPTIMIZING = EXP_OPTIMIZE
    End Enum
End Class

''' <summary>
''' Pairs an explorer tree node with the form shown for it and a flag for whether that form is
''' displayed; all three start empty or False.
''' </summary>
Public Class ExplorerNode

    Protected m_node As TreeNode
    Protected m_nodeForm As Form
    Protected m_formDisplayed As Boolean

    Public Property Node() As TreeNode
        Get
            Return m_node
        End Get
        Set(ByVal Value As TreeNode)
            m_node = Value
        End Set
    End Property

    Public Property NodeForm() As Form
        Get
            Return m_nodeForm
        End Get
        Set(ByVal Value As Form)
            m_nodeForm = Value
        End Set
    End Property

    Public Property FormDisplayed() As Boolean
        Get
            Return m_formDisplayed
        End Get
        Set(ByVal Value As Boolean)
            m_formDisplayed = Value
        End Set
    End Property

    Sub New()
        m_node = Nothing
        m_nodeForm = Nothing
        m_formDisplayed = False
    End Sub
End Class

''' <summary>
''' Strongly typed list of ExplorerNode built on CollectionBase; the overrides below check the value
''' on every insert, remove, set and validation.
''' </summary>
Public Class ExplorerNodeCollection
    Inherits System.Collections.CollectionBase

    Default Overloads Property Item(ByVal index As Integer) As ExplorerNode
        Get
            Return CType(List.Item(index), ExplorerNode)
        End Get
        Set(ByVal Value As ExplorerNode)
            List.Item(index) = Value
        End Set
    End Property

    Public Overloads Function Add(ByVal value As ExplorerNode) As Integer
        Return List.Add(value)
    End Function

    Public Overloads Function IndexOf(ByVal value As ExplorerNode) As Integer
        Return List.IndexOf(value)
    End Function

    Public Overloads Sub Insert(ByVal index As Integer, ByVal value As ExplorerNode)
        List.Insert(index, value)
    End Sub

    Public Overloads Sub Remove(ByVal value As ExplorerNode)
        List.Remove(value)
    End Sub

    Public Overloads Function Contains(ByVal value As ExplorerNode) As Boolean
        Return List.Contains(value)
    End Function

    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
        ' The check compares exact runtime types, so an instance of a class derived from
        ' ExplorerNode is rejected too.
        If Not value.GetType().Equals(GetType(ExplorerNode)) Then
            Throw New ArgumentException("value must derive from type ExplorerNode.", "value")
        End If
    End Sub

    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
        If Not value.GetType().Equals(GetType(ExplorerNode)) Then
            Throw New ArgumentException("value must derive from type ExplorerNode.", "value")
        End If
    End Sub

    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
        If Not newValue.GetType().Equals(GetType(ExplorerNode)) Then
            Throw New ArgumentException("newValue must derive from type ExplorerNode.", "newValue")
        End If
    End Sub

    Protected Overrides Sub OnValidate(ByVal value As Object)
        If Not value.GetType().Equals(GetType(ExplorerNode)) Then
            Throw New ArgumentException("value must derive from type ExplorerNode.", "value")
        End If
    End Sub
End Class

Public Class Grid
    ''' <summary>
    ''' Sets the grid's height to fit its rows, capped at maxHeight; a hidden grid or a Nothing
    ''' table is left as it is.
    ''' </summary>
    Public Shared Sub SetGridHeight(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal data As DataTable, ByVal maxHeight As Integer)
        Try
            If data Is Nothing Then
                Exit Sub
            End If

            If Not theGrid.Visible Then
                Return
            End If

            ' Scrolls back to the first column before the grid is measured.
            If theGrid.LeftCol > 0 Then
                theGrid.LeftCol = 0
            End If

            ' The current row, or the first selected row if there is one, is saved here; the grid
            ' sits on row 0 while it is resized, and the saved row is restored at the end.
            Dim currentSelectedRow As Integer
            If theGrid.SelectedRows.Count = 0 Then
                currentSelectedRow = theGrid.Row
            Else
                currentSelectedRow = CInt(theGrid.SelectedRows(0))
            End If
            theGrid.Row = 0

            Dim horizontalScrollBarVisible As Boolean
            horizontalScrollBarVisible = theGrid.HScrollBar.Visible

            Dim numRows As Integer
            numRows = data.Rows.Count

            ' An empty table is sized as one row, so the grid keeps room for a single blank row.
            If numRows = 0 Then
                numRows = 1
            End If
            ' Each row counts RowHeight plus 1.5 pixels; for example, captions of 20 and 0,
            ' RowHeight 18 and 3 rows give 20 + 0 + CInt(58.5) = 20 + 58 under banker's rounding =
            ' 78, and the padding below brings it to 82.
            Dim totalHeight As Integer = theGrid.Frame.CaptionHeight + theGrid.Splits(0).CaptionHeight + CInt(numRows * (theGrid.RowHeight + 1.5))
            If horizontalScrollBarVisible Then
                totalHeight += theGrid.HScrollBar.Height
            End If
            ' Fixed padding is added: 5 pixels for one row, 4 for two to ten rows, and none above
            ' ten.
            If numRows = 1 Then
                totalHeight += 5
            ElseIf numRows <= 10 Then
                totalHeight += 4
            End If

            theGrid.Height = Math.Min(maxHeight, totalHeight)
            theGrid.Row = currentSelectedRow
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fits the width to the visible columns, never narrower than 200 pixels nor wider than
    ''' maxWidth; for example, columns of 80 and 60 with a 17-pixel record selector give 140 + 6 +
    ''' 17 = 163, which is raised to 200.
    ''' </summary>
    Public Shared Sub SetGridWidth(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal maxWidth As Integer)
        Try
            If Not theGrid.Visible Then
                Exit Sub
            End If

            Dim totalWidth As Integer

            totalWidth = CalculateWidth(theGrid)

            totalWidth = Math.Max(totalWidth, 200)

            theGrid.Width = Math.Min(totalWidth, maxWidth)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sums the widths of the visible display columns in the first split plus 3 pixels per column,
    ''' then adds the record selector and the vertical scroll bar when present; the grid itself is
    ''' not changed.
    ''' </summary>
    Public Shared Function CalculateWidth(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Integer
        Dim totalGridWidth As Integer = 0
        Dim j As Integer
        Dim visibleColumns As Integer = 0

        For j = 0 To theGrid.Splits(0).DisplayColumns.Count - 1
            ' sum width of visible columns;
            If theGrid.Splits(0).DisplayColumns(j).Visible Then
                totalGridWidth += theGrid.Splits(0).DisplayColumns(j).Width
                visibleColumns += 1
            End If
        Next

        ' add three pixels for each visible column
        totalGridWidth += visibleColumns * 3

        ' add a record selector if present
        If theGrid.RecordSelectors Then
            totalGridWidth += theGrid.RecordSelectorWidth
        End If

        ' if vertical scroll bar is present; account for it in the width
        If theGrid.VScrollBar.Visible Then
            totalGridWidth += theGrid.VScrollBar.Width
        End If

        Return totalGridWidth
    End Function

    ''' <summary>
    ''' Uses the same height formula as SetGridHeight but leaves out the horizontal scroll bar, and
    ''' zero rows return 0 instead of one row's height.
    ''' </summary>
    Public Shared Function CalculateHeight(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal numRows As Integer) As Integer
        Try
            If numRows = 0 Then
                Return 0
            End If

            Dim totalHeight As Integer = theGrid.Frame.CaptionHeight + theGrid.Splits(0).CaptionHeight + CInt(numRows * (theGrid.RowHeight + 1.5))
            If numRows = 1 Then
                totalHeight += 5
            ElseIf numRows <= 10 Then
                totalHeight += 4
            End If
            Return totalHeight

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only ever widens the grid; a grid already wider than its content keeps its width.
    ''' </summary>
    Public Shared Sub EnlargeGrid(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            If Not theGrid.Visible Then
                Exit Sub
            End If

            Dim totalWidth As Integer

            totalWidth = CalculateWidth(theGrid)

            If totalWidth > theGrid.Width Then
                theGrid.Width = totalWidth
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Auto-sizes each column of the first split, indexing display columns by the grid's column
    ''' count.
    ''' </summary>
    Public Shared Sub ColumnAutoSize(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            Dim j As Integer
            For j = 0 To theGrid.Columns.Count - 1
                theGrid.Splits(0).DisplayColumns(j).AutoSize()
            Next
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up printing and opens a preview: the title becomes an italic page header in the
    ''' existing header font and size, column headers repeat on each page, and the grid's colors are
    ''' used.
    ''' </summary>
    Public Shared Sub PrintGrid(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal title As String)
        Try
            If Not theGrid.Visible Then
                Exit Sub
            End If

            With theGrid.PrintInfo
                Dim customFont As New System.Drawing.Font(.PageHeaderStyle.Font.Name, .PageHeaderStyle.Font.Size, System.Drawing.FontStyle.Italic)
                .PageHeaderStyle.Font = customFont
                .PageHeader = title
                .RepeatColumnHeaders = True
                .PageFooter = "Page: \p"
                .UseGridColors = True
                .PrintPreview()

            End With

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports to the relative path best.xls, which resolves against the process's current working
    ''' directory.
    ''' </summary>
    Public Shared Sub ExportGrid(ByVal theGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal title As String)
        Try
            If Not theGrid.Visible Then
                Exit Sub
            End If

            ' new to C1TrueDbGrid 4.0, no need create an instance of Excel object (in the previous versions user need
            ' create Excel application and then use it):
            theGrid.ExportToExcel("best.xls")
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
End Class
