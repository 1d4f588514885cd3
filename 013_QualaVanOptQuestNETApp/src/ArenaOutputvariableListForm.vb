' Lists Arena output variables in a grid, optionally narrowed to one category and one data type
' given to the constructor. The base form drives the flow: CreateOutputDataTable builds a
' six-column table, ShowOutput decides which variables belong here, and FillRow writes one row per
' variable. Each row keeps its OutputVariable object in the last column, which the Activated
' handler and the selection and cell-style hooks read back to refresh include flags, to enable the
' add-array button only for whole-array outputs and to gray their include cells. AddArrayElement
' passes a chosen array element to the parent explorer form.
Imports System.Resources

Public Class ArenaOutputVariableListForm
    Inherits OutputVariableListForm

#Region " Private Variables "
    ''' <summary>
    ''' An empty string means no category filter; together with _dataType it picks the labels in
    ''' InitForm and the columns hidden in SetGridProperties.
    ''' </summary>
    Private _category As String
    Private _dataType As String
#End Region

    Public Sub New(ByVal parent As ExplorerForm, ByVal category As String, ByVal dataType As String)
        MyBase.New(parent)
        _category = category
        _dataType = dataType
    End Sub

#Region " Properties "
    ''' <summary>
    ''' These indices, 0 to 5, must follow the order in which CreateOutputDataTable adds columns,
    ''' because FillRow and the grid lookups address cells by index, not by the localized header
    ''' text.
    ''' </summary>
    Protected Overrides ReadOnly Property IncludeColumn() As Integer
        Get
            Return 0
        End Get
    End Property
    Protected ReadOnly Property CategoryColumn() As Integer
        Get
            Return 1
        End Get
    End Property
    Protected ReadOnly Property DataTypeColumn() As Integer
        Get
            Return 2
        End Get
    End Property
    Protected Overrides ReadOnly Property NameColumn() As Integer
        Get
            Return 3
        End Get
    End Property
    Protected ReadOnly Property ResponseTypeColumn() As Integer
        Get
            Return 4
        End Get
    End Property
    Protected Overrides ReadOnly Property TagColumn() As Integer
        Get
            Return 5
        End Get
    End Property
    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaOutputVariableListFormStrings"
        End Get
    End Property
    Protected Overrides ReadOnly Property MaxGridHeight() As Integer
        Get
            Dim h As Integer   ' maximum height of grid
            ' Leaves room below the grid for the add-array button plus a 16 pixel margin; e.g.
            ' Panel1 at Y 400, grid top 40 and button height 24 give 400 - 40 - 40 = 320.
            h = (Panel1.Location.Y - OutputListGrid.Top) - (BtnAddArray.Height + 16) ' less button
            Return h
        End Get
    End Property
#End Region

#Region " Methods - Overridden "
    ''' <summary>
    ''' Filters by exact, case-sensitive text: with both filters set, a variable must match category
    ''' and data type; with only a category, any data type in it passes.
    ''' </summary>
    Protected Overrides Function ShowOutput(ByVal outvar As OutputVariable) As Boolean
        ' No category is the summary view, so every variable is shown and _dataType is not
        ' checked.
        If _category.Length = 0 Then
            Return True
        End If
        If String.Equals(outvar.SimulationOutput.Category, _category) Then
            If (_dataType.Length = 0) Then
                Return True
            Else
                If String.Equals(outvar.SimulationOutput.DataType, _dataType) Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Protected Overrides Sub CreateOutputDataTable()
        Try
            Dim outvarColumn As DataColumn
            Dim myResources As New ResourceManager(MyStrings, [GetType]().Assembly)
            ' Column headers come from the localized resources, so code must not look columns up
            ' by name.
            m_GridData = New DataTable("OutputVariableGridList")

            outvarColumn = New DataColumn(myResources.GetString("STR_INCLUDED"))
            outvarColumn.DataType = System.Type.GetType("System.Boolean")
            m_GridData.Columns.Add(outvarColumn)

            outvarColumn = New DataColumn(myResources.GetString("STR_CATEGORY"))
            outvarColumn.DataType = System.Type.GetType("System.String")
            m_GridData.Columns.Add(outvarColumn)

            outvarColumn = New DataColumn(myResources.GetString("STR_DATATYPE"))
            outvarColumn.DataType = System.Type.GetType("System.String")
            m_GridData.Columns.Add(outvarColumn)

            outvarColumn = New DataColumn(myResources.GetString("STR_NAME"))
            outvarColumn.DataType = System.Type.GetType("System.String")
            m_GridData.Columns.Add(outvarColumn)

            outvarColumn = New DataColumn(myResources.GetString("STR_RESPONSETYPE"))
            outvarColumn.DataType = System.Type.GetType("System.String")
            m_GridData.Columns.Add(outvarColumn)

            ' Holds the OutputVariable object itself so grid rows can be mapped back to the
            ' variable they show.
            outvarColumn = New DataColumn("Internal Tag")
            outvarColumn.DataType = System.Type.GetType("System.Object")
            m_GridData.Columns.Add(outvarColumn)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes cells by the column index properties, so it depends on the table layout built by
    ''' CreateOutputDataTable.
    ''' </summary>
    Protected Overrides Sub FillRow(ByVal row As DataRow, ByVal outvar As OutputVariable)
        Dim myResources As New ResourceManager(MyStrings, [GetType]().Assembly)
        Try
            row.Item(IncludeColumn) = outvar.Included
            row.Item(CategoryColumn) = outvar.SimulationOutput.Category
            row.Item(DataTypeColumn) = outvar.SimulationOutput.DataType
            row.Item(NameColumn) = outvar.Name
            row.Item(ResponseTypeColumn) = outvar.SimulationOutput.ResponseTypeAsText
            row.Item(TagColumn) = outvar
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub


    Public Overrides Sub AddOutputVariableToList(ByVal outvar As OutputVariable)
        Try
            ' Check outvar for appropriateness for grid
            If Not ShowOutput(outvar) Then Exit Sub 'Verify that the correct type of output variable gets this function
            ' Skips until the grid has been bound to m_GridData, so rows are only added to a table
            ' the grid displays.
            If OutputListGrid.DataSource Is Nothing Then Exit Sub
            For Each row As DataRow In m_GridData.Rows
                ' Compares by object reference, so a variable already listed is only selected, not
                ' added twice.
                If CType(row.Item(TagColumn), OutputVariable) Is outvar Then
                    SelectOutputVariable(outvar)
                    Exit Sub
                End If
            Next
            Dim newRow As DataRow = m_GridData.NewRow
            FillRow(newRow, outvar)
            m_GridData.Rows.Add(newRow)
            SelectOutputVariable(outvar)
            ' The extra row can change the grid height, which also moves the add-array button
            ' through the ResizeGrid override.
            ResizeGrid()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub InitForm()
        Try
            Dim myResources As New ResourceManager(MyStrings, [GetType]().Assembly)
            Dim responses As String = myResources.GetString("STR_RESPONSES")

            ' Picks texts by filter level, e.g. category "Resource" with no data type gives the
            ' label "<responses> Resource" and the caption "Resource <summary>".
            If _category.Length = 0 And _dataType.Length = 0 Then
                ' Dealing with the Summary node
                LabelOutputs.Text = responses
                OutputListGrid.Caption = responses & " " & myResources.GetString("STR_SUMMARY")
            ElseIf _dataType.Length = 0 Then
                ' Dealing with the category of variables
                LabelOutputs.Text = responses & " " & _category
                OutputListGrid.Caption = _category & " " & myResources.GetString("STR_SUMMARY")
            Else
                ' Dealing with a specific datatype within a category
                LabelOutputs.Text = responses & " " & _category & " " & _dataType
                OutputListGrid.Caption = _dataType & " " & myResources.GetString("STR_SUMMARY")
            End If
            BtnAddArray.Visible = True
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub SetGridProperties()
        Try
            MyBase.SetGridProperties()
            ' A filtered column holds the same value in every row, so it is hidden.
            If _category.Length > 0 Then
                OutputListGrid.Splits(0).DisplayColumns(CategoryColumn).Visible = False
            End If
            If _dataType.Length > 0 Then
                OutputListGrid.Splits(0).DisplayColumns(DataTypeColumn).Visible = False
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub ResizeGrid()
        MyBase.ResizeGrid()
        ' Runs after the base resize so the button sits 8 pixels below the grid's new bottom edge.
        BtnAddArray.Location = New Point(OutputListGrid.Location.X, OutputListGrid.Top + OutputListGrid.Height + 8)
    End Sub
    Protected Overrides Sub ResizeGridHeight()
        MyBase.ResizeGridHeight()
        BtnAddArray.Location = New Point(OutputListGrid.Location.X, OutputListGrid.Top + OutputListGrid.Height + 8)
    End Sub
#End Region

#Region " Event Handlers "
    Private Sub ArenaOutputVariableListForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Dim outvar As OutputVariable
        Try
            ' Re-reads Included from each row's variable so the checkboxes show current values
            ' whenever the form is activated.
            For Each row As DataRow In m_GridData.Rows
                outvar = CType(row.Item(TagColumn), OutputVariable)
                row.Item(IncludeColumn) = outvar.Included
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    Protected Overrides Sub GridSelectChange()
        Try
            Dim outvar As OutputVariable
            ' The button is enabled only when exactly one row is selected and its variable is a
            ' whole array (ARRAY).
            If OutputListGrid.SelectedRows.Count = 1 Then
                outvar = CType(OutputListGrid.Columns(TagColumn).CellValue(OutputListGrid.SelectedRows(0)), OutputVariable)
                If outvar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY Then
                    BtnAddArray.Enabled = True
                Else
                    BtnAddArray.Enabled = False
                End If
            Else
                BtnAddArray.Enabled = False
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
    Protected Overrides Sub CellStyle(ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Dim outvar As OutputVariable
        Try
            ' Only include cells are styled; whole-array rows are grayed there, matching
            ' SimulationOutput.AllowInclude, which is False for them.
            If e.Col <> IncludeColumn Then Exit Sub
            outvar = CType(OutputListGrid.Columns(TagColumn).CellValue(e.Row), OutputVariable)
            If outvar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY Then
                e.CellStyle.BackColor = Color.LightGray
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub


    Protected Overrides Sub AddArrayElement()
        Dim outvar As OutputVariable
        Try
            ' Checks the selection again rather than trusting the button state, and disables the
            ' button when the selection does not allow it.
            If OutputListGrid.SelectedRows.Count <> 1 Then
                BtnAddArray.Enabled = False
                Exit Sub
            Else
                outvar = CType(OutputListGrid.Columns(TagColumn).CellValue(OutputListGrid.SelectedRows(0)), OutputVariable)
                If Not outvar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY Then
                    BtnAddArray.Enabled = False
                    Exit Sub
                End If
            End If
            ' The dialog collects the element indices; only on OK is the element added through the
            ' MDI parent, which must be an ArenaExplorerForm, or the error is shown by the Catch
            ' block.
            Using sv As New ArenaSelectArrayElementForm(outvar)
                If sv.ShowDialog = DialogResult.OK Then
                    Dim ed As ArenaExplorerForm = CType(Me.MdiParent, ArenaExplorerForm)
                    ed.AddArrayElementOutputVariable(outvar, sv.Dimension1, sv.Dimension2)
                End If
                sv.Close()
            End Using
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
#End Region

End Class
