''' <summary>
''' Shows a collection of decision variables in a grid, with one row for each variable that
''' ShowVariable accepts. The user can tick which variables are included, and selected variables are
''' handed to the parent explorer form for editing. The constructor builds an empty table, so the
''' Variables property must be set before the form loads: the Load handler fills the table from it,
''' binds the table to the grid and sizes the form to the parent's child size. Each row keeps the
''' variable object itself in a hidden tag column, and lookups, edits, validity highlighting and
''' include write-back all go through that reference. The grid's own selection is cancelled and
''' replaced by mouse and key handlers, and many members are overridable so a derived form can
''' change the filter, the column positions and the reactions to selection.
''' </summary>
Public Class VariableListForm

#Region " Form Construction "

    ''' <summary>
    ''' The parent must be an ExplorerForm, because Load, EditSelectedVariable and Print cast
    ''' MdiParent back to that type. The table's columns are created here, before any variables are
    ''' known.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        CreateVariablesDataTable()

        ' The list stays empty until Variables is assigned, and LoadGrid iterates it during Load,
        ' so the caller assigns it before the form is shown.
        m_Vars = Nothing

        MdiParent = parent
    End Sub

#End Region

#Region " Member Variables "

    Protected m_MyStrings As String
    ''' <summary>
    ''' These are the same objects the grid rows point to through the tag column, so UpdateIncludes
    ''' writes the checkbox states straight into this collection's variables.
    ''' </summary>
    Protected m_Vars As DecisionVariableCollection
    ''' <summary>
    ''' Bound as the grid's DataSource in LoadGrid. FindVariableInGrid, UpdateIncludes and
    ''' SetErrorProvider walk it in table order, which need not match the grid's displayed sort.
    ''' </summary>
    Protected m_GridData As System.Data.DataTable

#End Region

#Region " Public Properties "

    Public Property Variables() As DecisionVariableCollection
        Get
            Return m_Vars
        End Get
        Set(ByVal Value As DecisionVariableCollection)
            m_Vars = Value
        End Set
    End Property

#End Region

#Region " Protected Properties "

    ''' <summary>
    ''' The column index properties must match the order in which CreateVariablesDataTable adds
    ''' columns. For example, TagColumn returns 8 and so addresses the ninth column, "Internal Tag".
    ''' A derived form that changes the table layout must override these together.
    ''' </summary>
    Protected Overridable ReadOnly Property IncludeColumn() As Integer
        Get
            Return 0
        End Get
    End Property

    Protected Overridable ReadOnly Property NameColumn() As Integer
        Get
            Return 1
        End Get
    End Property

    Protected Overridable ReadOnly Property TypeColumn() As Integer
        Get
            Return 2
        End Get
    End Property

    Protected Overridable ReadOnly Property LowerBoundColumn() As Integer
        Get
            Return 3
        End Get
    End Property

    Protected Overridable ReadOnly Property SuggestedValueColumn() As Integer
        Get
            Return 4
        End Get
    End Property

    Protected Overridable ReadOnly Property UpperBoundColumn() As Integer
        Get
            Return 5
        End Get
    End Property

    Protected Overridable ReadOnly Property StepSizeColumn() As Integer
        Get
            Return 6
        End Get
    End Property

    Protected Overridable ReadOnly Property DescrColumn() As Integer
        Get
            Return 7
        End Get
    End Property

    Protected Overridable ReadOnly Property TagColumn() As Integer
        Get
            Return 8
        End Get
    End Property

    ''' <summary>
    ''' Base name of the resource set, looked up in this form's assembly whenever a ResourceManager
    ''' is created. It supplies the column headers and the grid error message.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.VariableListFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' The height from the grid's top down to Panel1's top, minus 8. For example, a panel at Y=400
    ''' with the grid top at 40 gives 352.
    ''' </summary>
    Protected Overridable ReadOnly Property MaxGridHeight() As Integer
        Get
            Return Panel1.Location.Y - VarListGrid.Top - 8
        End Get
    End Property

    ''' <summary>
    ''' The form width minus the grid's left edge, minus 8. For example, a form 600 wide with the
    ''' grid at 12 gives 580.
    ''' </summary>
    Protected ReadOnly Property MaxGridWidth() As Integer
        Get
            Return Me.Width - VarListGrid.Left - 8
        End Get
    End Property

#End Region

#Region " Protected Methods and Functions "

    ''' <summary>
    ''' Filter hook that accepts every variable in the base form. LoadGrid and UpdateVariableInList
    ''' both consult it, so a rejected variable never gets a row and updates for it are ignored.
    ''' </summary>
    Protected Overridable Function ShowVariable(ByVal var As DecisionVariable) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds nine columns whose order defines the index properties, with headers read from
    ''' resources. The bounds and suggested value are typed Double, while step size is String
    ''' because FillRow stores its text form. An error is reported through OptQuestEx.ShowException
    ''' and not rethrown.
    ''' </summary>
    Protected Overridable Sub CreateVariablesDataTable()
        Try
            Dim theColumn As DataColumn
            Dim theResourceManager As Resources.ResourceManager = New Resources.ResourceManager(MyStrings, Me.GetType.Assembly)

            'set up variables datatable
            m_GridData = New DataTable("VariableGridList")

            'add columns
            'add include in run? column
            theColumn = New DataColumn(theResourceManager.GetString("STR_INCLUDED"), Type.GetType("System.Boolean"))
            m_GridData.Columns.Add(theColumn)
            'add name column
            theColumn = New DataColumn(theResourceManager.GetString("STR_NAME"), Type.GetType("System.String"))
            m_GridData.Columns.Add(theColumn)
            'add type column
            theColumn = New DataColumn(theResourceManager.GetString("STR_TYPE"), Type.GetType("System.String"))
            m_GridData.Columns.Add(theColumn)
            'add lower bound column
            theColumn = New DataColumn(theResourceManager.GetString("STR_LB"), Type.GetType("System.Double"))
            m_GridData.Columns.Add(theColumn)
            'add suggested value column
            theColumn = New DataColumn(theResourceManager.GetString("STR_SUGGVAL"), Type.GetType("System.Double"))
            m_GridData.Columns.Add(theColumn)
            'add upper bound column
            theColumn = New DataColumn(theResourceManager.GetString("STR_UB"), Type.GetType("System.Double"))
            m_GridData.Columns.Add(theColumn)
            'add step column
            theColumn = New DataColumn(theResourceManager.GetString("STR_STEP"), Type.GetType("System.String"))
            m_GridData.Columns.Add(theColumn)
            'add description column
            theColumn = New DataColumn(theResourceManager.GetString("STR_DESCR"), Type.GetType("System.String"))
            m_GridData.Columns.Add(theColumn)
            'add tag
            theColumn = New DataColumn("Internal Tag", Type.GetType("System.Object"))
            m_GridData.Columns.Add(theColumn)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Public so the parent can resize this child. The grid is refitted after the size is set
    ''' because MaxGridWidth and MaxGridHeight read the current form and panel geometry.
    ''' </summary>
    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
        ResizeGrid()
    End Sub

    ''' <summary>
    ''' Width is set first, then height, which also receives the table.
    ''' </summary>
    Protected Overridable Sub ResizeGrid()
        Grid.SetGridWidth(VarListGrid, MaxGridWidth)
        Grid.SetGridHeight(VarListGrid, m_GridData, MaxGridHeight)
    End Sub

    ''' <summary>
    ''' The base form does nothing here; adding rows is left to derived forms.
    ''' </summary>
    Public Overridable Sub AddVariableToList(ByVal var As DecisionVariable)
    End Sub

    ''' <summary>
    ''' Refreshes the row of a variable that is already listed. Matching is by object reference, so
    ''' a different object with the same name is not found and nothing changes. After refilling,
    ''' columns are autosized, the grid is refitted and the error indicator is recomputed, because
    ''' the variable's validity may have changed.
    ''' </summary>
    Public Sub UpdateVariableInList(ByVal var As DecisionVariable)
        Try
            If Not ShowVariable(var) Then
                Exit Sub
            End If

            Dim theRow As DataRow = FindVariableInGrid(var)
            If Not theRow Is Nothing Then
                ' Replaces the current selection with this variable's row and raises
                ' GridSelectChange, so a derived form can react to the updated variable.
                SelectVariable(var)
                FillRow(theRow, var)
                Grid.ColumnAutoSize(VarListGrid)
                ResizeGrid()
                SetErrorProvider()
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With more than one row selected, collects the variables whose AllowInclude is true and
    ''' passes them as one collection to EditVariableList. Each disallowed row raises
    ''' GridSelectChange instead. With one or no selection, the grid's current row is used rather
    ''' than the SelectedRows list.
    ''' </summary>
    Private Sub EditSelectedVariable()
        Try
            Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)

            If VarListGrid.SelectedRows.Count > 1 Then
                Dim i As Integer
                Dim vars As New DecisionVariableCollection
                Dim var As DecisionVariable
                For i = 0 To VarListGrid.SelectedRows.Count - 1
                    ' SelectedRows holds grid row indices, and CellValue of the hidden tag column
                    ' returns the variable behind that row.
                    var = CType(VarListGrid.Columns(TagColumn).CellValue(VarListGrid.SelectedRows(i)), DecisionVariable)
                    If var.AllowInclude Then
                        vars.Add(var)
                    Else
                        GridSelectChange()
                    End If
                Next
                theMgr.EditVariableList(vars)
            Else
                Dim var As DecisionVariable = CType(VarListGrid.Columns(TagColumn).CellValue(VarListGrid.Row), DecisionVariable)
                If var.AllowInclude Then
                    theMgr.EditVariable(var)
                Else
                    GridSelectChange()
                End If
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the variable's fields into the row by column index. Storing the variable itself in
    ''' TagColumn is what links the row back to the object for every later lookup.
    ''' </summary>
    Protected Overridable Sub FillRow(ByVal row As DataRow, ByVal var As DecisionVariable)
        Dim theResourceManager As New Resources.ResourceManager(MyStrings, Me.GetType.Assembly)

        Try
            row(IncludeColumn) = var.Included
            row(NameColumn) = var.Name
            row(TypeColumn) = var.TypeAsText
            row(LowerBoundColumn) = var.LowerBound
            row(SuggestedValueColumn) = var.SuggestedValue
            row(UpperBoundColumn) = var.UpperBound
            row(DescrColumn) = var.Description
            row(StepSizeColumn) = var.DiscreteStepSizeAsText
            row(TagColumn) = var
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan using reference equality. Returns the first row holding the same object, or
    ''' Nothing when the variable has no row, for example because ShowVariable filtered it out.
    ''' </summary>
    Private Function FindVariableInGrid(ByVal var As DecisionVariable) As DataRow
        Dim i As Integer
        Dim theRow As DataRow
        For i = 0 To m_GridData.Rows.Count - 1
            theRow = m_GridData.Rows(i)
            If theRow(TagColumn) Is var Then
                Return theRow
            End If
        Next i
        Return Nothing
    End Function

    ''' <summary>
    ''' Does nothing before the grid is bound. Rows are read by grid display position through
    ''' CellValue, so the match works whatever the sort. If the variable is not found, the selection
    ''' is left empty and GridSelectChange is not raised.
    ''' </summary>
    Protected Sub SelectVariable(ByVal var As DecisionVariable)
        Try
            Dim theVar As DecisionVariable

            If VarListGrid.DataSource Is Nothing Then Exit Sub

            'clear out any selections
            VarListGrid.SelectedRows.Clear()
            'Find row number of the variable
            Dim rowNum As Integer
            For rowNum = 0 To m_GridData.Rows.Count - 1
                theVar = CType(VarListGrid.Columns(TagColumn).CellValue(rowNum), DecisionVariable)
                If theVar Is var Then
                    'add to selected rows
                    VarListGrid.SelectedRows.Add(rowNum)
                    ' so form will be updated properly
                    GridSelectChange()
                    Exit For
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes each row's checkbox state back into its variable. Returns True if at least one
    ''' variable's Included value changed. For example, three rows with one box toggled returns
    ''' True, and no toggles returns False.
    ''' </summary>
    Public Function UpdateIncludes() As Boolean
        Dim blnRet As Boolean = False
        Try
            Dim i As Integer
            Dim row As DataRow
            Dim var As DecisionVariable
            Dim included As Boolean
            For i = 0 To m_GridData.Rows.Count - 1
                row = m_GridData.Rows(i)
                var = CType(row(TagColumn), DecisionVariable)
                included = Convert.ToBoolean(row(IncludeColumn))
                If var.Included <> included Then
                    var.Included = included
                    blnRet = True
                End If
            Next
            Return blnRet
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function

#End Region

#Region " Event Procedures "

    ''' <summary>
    ''' Order matters here: InitForm lets a derived form prepare, LoadGrid fills and binds the
    ''' table, then the form takes the parent's ChildSize.
    ''' </summary>
    Private Sub VariableListForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()

        LoadGrid()

        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        ResizeForm(theMgr.ChildSize)
    End Sub

    ''' <summary>
    ''' Setup hook; empty in the base form.
    ''' </summary>
    Protected Overridable Sub InitForm()
    End Sub

    ''' <summary>
    ''' Rows are added before binding, so the grid receives the full table at once. The column
    ''' settings and autosizing come after binding because they address grid columns built from the
    ''' bound table. When there are rows, the first one is selected and GridSelectChange is raised;
    ''' an empty list leaves nothing selected.
    ''' </summary>
    Protected Sub LoadGrid()
        Try
            Dim var As DecisionVariable
            Dim theRow As DataRow
            For Each var In m_Vars
                If ShowVariable(var) Then
                    theRow = m_GridData.NewRow()
                    FillRow(theRow, var)
                    m_GridData.Rows.Add(theRow)
                End If
            Next

            VarListGrid.DataSource = m_GridData

            SetGridProperties()

            Grid.ColumnAutoSize(VarListGrid)
            ResizeGrid()

            If m_GridData.Rows.Count > 0 Then
                VarListGrid.SelectedRows.Add(0)
                GridSelectChange()
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the include column as checkboxes, sorts by name ascending and hides the tag column.
    ''' Turning on FetchStyle for every column makes the grid raise FetchCellStyle, which CellStyle
    ''' uses to highlight invalid variables.
    ''' </summary>
    Protected Overridable Sub SetGridProperties()
        Try
            VarListGrid.Columns(IncludeColumn).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
            VarListGrid.Columns(NameColumn).SortDirection = C1.Win.C1TrueDBGrid.SortDirEnum.Ascending
            VarListGrid.Splits(0).DisplayColumns(StepSizeColumn).Style.HorizontalAlignment = CType(3, C1.Win.C1TrueDBGrid.AlignHorzEnum)
            VarListGrid.Splits(0).DisplayColumns(TagColumn).Visible = False

            With VarListGrid.Splits(0)
                Dim intIndex As Integer
                'set the column to fetch style
                For intIndex = 0 To VarListGrid.Columns.Count - 1
                    .DisplayColumns(intIndex).FetchStyle = True
                Next
            End With

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub SelectAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllBtn.Click
        SelectAllVariables()
    End Sub

    ''' <summary>
    ''' Ticks only the rows whose variable has AllowInclude set. The variables themselves are
    ''' unchanged until UpdateIncludes copies the states back.
    ''' </summary>
    Protected Sub SelectAllVariables()
        Try
            Dim i As Integer
            Dim var As DecisionVariable
            For i = 0 To m_GridData.Rows.Count - 1
                var = CType(m_GridData.Rows(i)(TagColumn), DecisionVariable)
                If var.AllowInclude Then
                    m_GridData.Rows(i)(IncludeColumn) = True
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub ClearAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllBtn.Click
        ClearAllVariables()
    End Sub

    ''' <summary>
    ''' Unticks every row. As with selecting all, the variables change only when UpdateIncludes
    ''' runs.
    ''' </summary>
    Protected Overridable Sub ClearAllVariables()
        Try
            Dim i As Integer
            Dim var As DecisionVariable
            For i = 0 To m_GridData.Rows.Count - 1
                var = CType(m_GridData.Rows(i)(TagColumn), DecisionVariable)
                m_GridData.Rows(i)(IncludeColumn) = False
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub ModifyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyBtn.Click
        EditSelectedVariable()
    End Sub

    ''' <summary>
    ''' The row check keeps EditSelectedVariable from reading a tag from an empty grid.
    ''' </summary>
    Private Sub VarListGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarListGrid.DoubleClick
        If m_GridData.Rows.Count > 0 Then EditSelectedVariable()
    End Sub

    ''' <summary>
    ''' Cancels editing in every column except the include column, which leaves the grid read-only
    ''' apart from the checkbox. A variable without AllowInclude cancels the edit too.
    ''' IncludeClicked is called in every case, with e.Cancel already set.
    ''' </summary>
    Protected Sub VarListGrid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles VarListGrid.BeforeColEdit
        If e.ColIndex <> IncludeColumn Then e.Cancel = True

        Dim var As DecisionVariable = CType(VarListGrid.Columns(TagColumn).CellValue(VarListGrid.Row), DecisionVariable)
        If Not var.AllowInclude Then e.Cancel = True

        IncludeClicked(e)
    End Sub

    ''' <summary>
    ''' Hook for a derived form; empty in the base form.
    ''' </summary>
    Protected Overridable Sub IncludeClicked(ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs)
    End Sub

    ''' <summary>
    ''' After the user resizes a column, only the grid height is recomputed against MaxGridHeight.
    ''' </summary>
    Private Sub VarListGrid_ColResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColResizeEventArgs) Handles VarListGrid.ColResize
        ResizeGridHeight()
    End Sub

    Protected Overridable Sub ResizeGridHeight()
        Grid.SetGridHeight(VarListGrid, m_GridData, MaxGridHeight)
    End Sub

    Private Sub VarListGrid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles VarListGrid.FetchCellStyle
        CellStyle(e)
    End Sub

    ''' <summary>
    ''' Colors every cell except the include cell yellow on black when the row's variable is not
    ''' Valid. This works only because SetGridProperties turned on FetchStyle for each column.
    ''' </summary>
    Protected Overridable Sub CellStyle(ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Try
            If e.Col = IncludeColumn Then Exit Sub

            Dim var As DecisionVariable = CType(VarListGrid.Columns(TagColumn).CellValue(e.Row), DecisionVariable)
            If Not var.Valid Then
                e.CellStyle.BackColor = System.Drawing.Color.Yellow
                e.CellStyle.ForeColor = System.Drawing.Color.Black
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the grid's error first, then stops at the first invalid variable to set one
    ''' grid-level message. The icon therefore shows whether any variable is invalid, not how many.
    ''' </summary>
    Protected Sub SetErrorProvider()
        Try
            ErrorProvider1.SetIconAlignment(VarListGrid, ErrorIconAlignment.TopLeft)
            ErrorProvider1.SetError(VarListGrid, "")

            Dim theRow As DataRow
            Dim var As DecisionVariable
            Dim i As Integer
            For i = 0 To m_GridData.Rows.Count - 1
                theRow = m_GridData.Rows(i)
                var = CType(theRow(TagColumn), DecisionVariable)
                If Not var.Valid Then
                    Dim theResourceManager As New Resources.ResourceManager(MyStrings, Me.GetType.Assembly)
                    ErrorProvider1.SetError(VarListGrid, theResourceManager.GetString("STR_ERRORINVAR"))
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the grid and the parent's CurrentFile to Grid.PrintGrid.
    ''' </summary>
    Public Sub Print()
        Try
            'print the grid
            Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
            Grid.PrintGrid(VarListGrid, theMgr.CurrentFile)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling every SelChange disables the grid's own selection. Selection is then driven only
    ''' by MouseUp, KeyUp and the code that adds to SelectedRows.
    ''' </summary>
    Private Sub VarListGrid_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles VarListGrid.SelChange
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Hook raised after each selection change this form makes; empty in the base form.
    ''' </summary>
    Protected Overridable Sub GridSelectChange()
    End Sub

    Private Sub BtnAddArray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddArray.Click
        AddArrayElement()
    End Sub

    ''' <summary>
    ''' Hook behind the add-array button; empty in the base form.
    ''' </summary>
    Protected Overridable Sub AddArrayElement()
    End Sub

    Private Sub VarListGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles VarListGrid.MouseUp
        'implement multi-select behavior
        '   left click: select row, unselect all others
        '   ctrl left click: add row to selection
        '   shift left click: select all rows between current and lastly selected
        Try
            Dim intNewRow As Integer
            intNewRow = VarListGrid.RowContaining(e.Y)
            ' RowContaining returns a negative value when the click is not on a row, and such
            ' clicks are ignored.
            If intNewRow < 0 Then Exit Sub

            Dim intIndex As Integer
            ' With Ctrl held, the clicked row is toggled in or out of the selection.
            If (Control.ModifierKeys And Keys.Control) > 0 Then
                'ctrl held down
                'check to see if row already selected
                If VarListGrid.SelectedRows.IndexOf(intNewRow) > -1 Then
                    'remove
                    VarListGrid.SelectedRows.RemoveAt(VarListGrid.SelectedRows.IndexOf(intNewRow))
                Else
                    'add to selection
                    VarListGrid.SelectedRows.Add(intNewRow)
                End If
            Else
                ' Shift trims the selection to its first entry, which acts as the anchor, then
                ' adds every row from the anchor to the clicked row inclusive. Any existing entry
                ' is removed before it is re-added, so no row appears twice. For example, anchor 2
                ' and a click on 5 gives 2,3,4,5, and anchor 5 and a click on 2 gives 5,4,3,2.
                ' With nothing selected, Shift adds nothing.
                If (Control.ModifierKeys And Keys.Shift) > 0 Then
                    'shift held down
                    'make sure there are rows already selected
                    For intIndex = VarListGrid.SelectedRows.Count - 1 To 1 Step -1
                        VarListGrid.SelectedRows.RemoveAt(intIndex)
                    Next intIndex
                    If VarListGrid.SelectedRows.Count > 0 Then
                        If VarListGrid.SelectedRows(0) > intNewRow Then
                            'going up
                            For intIndex = VarListGrid.SelectedRows(0) To intNewRow Step -1
                                'add row if not already selected
                                If VarListGrid.SelectedRows.IndexOf(intIndex) > -1 Then
                                    VarListGrid.SelectedRows.RemoveAt(VarListGrid.SelectedRows.IndexOf(intIndex))
                                End If
                                VarListGrid.SelectedRows.Add(intIndex)
                            Next intIndex
                        Else
                            'going down
                            For intIndex = VarListGrid.SelectedRows(0) To intNewRow
                                'add row if not already selected
                                If VarListGrid.SelectedRows.IndexOf(intIndex) > -1 Then
                                    VarListGrid.SelectedRows.RemoveAt(VarListGrid.SelectedRows.IndexOf(intIndex))
                                End If
                                VarListGrid.SelectedRows.Add(intIndex)
                            Next intIndex
                        End If
                    End If
                Else
                    'neither held down; select just this row
                    VarListGrid.SelectedRows.Clear()
                    VarListGrid.SelectedRows.Add(intNewRow)
                End If
            End If

            ' Raised after every click on a row, including Ctrl toggles.
            GridSelectChange()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub VarListGrid_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles VarListGrid.RowColChange
    End Sub

    Private Sub VarListGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VarListGrid.KeyUp
        'Implement single selection
        Try
            ' Up, Down, PageUp and PageDown collapse the selection to the grid's current row, so
            ' moving with the keyboard always leaves a single selection. Other keys leave the
            ' selection as it is.
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then
                Dim row As Integer
                row = VarListGrid.Row
                VarListGrid.SelectedRows.Clear()
                VarListGrid.SelectedRows.Add(row)
                GridSelectChange()
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#End Region

End Class
