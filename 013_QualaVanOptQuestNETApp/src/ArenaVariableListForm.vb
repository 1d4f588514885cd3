' Lists decision variables in a grid backed by a DataTable, and shows either all categories or
' only the one passed to the constructor. CreateVariablesDataTable builds eleven columns whose
' positions must match the column-index properties. FillRow writes one row per variable and stores
' the variable object itself in the last column. Selection, styling, activation and the add-array
' handler read the variable back from that column. Whole-array variables cannot be modified
' directly: the add-array button opens an element picker and passes the chosen dimensions to the
' MDI parent's AddArrayElementVariable.
Imports System.Resources

Imports C1.Win.C1TrueDBGrid

Imports QualaVan.OptQuestNET

Public Class ArenaVariableListForm
    Inherits VariableListForm

    ''' <summary>
    ''' Category filter given at construction; an empty string means every category is listed and
    ''' the category column stays visible.
    ''' </summary>
    Protected m_category As String

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal parent As ExplorerForm, ByVal category As String)
        MyBase.New(parent)
        m_category = category
    End Sub
#End Region

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaVariableListFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' These index properties must follow the order in which CreateVariablesDataTable adds columns,
    ''' because FillRow and every grid lookup address cells by these numbers.
    ''' </summary>
    Protected Overrides ReadOnly Property IncludeColumn() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Hidden by SetGridProperties when a category filter is set, since every row would then repeat
    ''' the same value.
    ''' </summary>
    Protected ReadOnly Property CategoryColumn() As Integer
        Get
            Return 1
        End Get
    End Property
    Protected Overrides ReadOnly Property NameColumn() As Integer
        Get
            Return 2
        End Get
    End Property
    ''' <summary>
    ''' Holds ControlTypeAsText, the resource-or-variable text, in the column headed by the
    ''' STR_ELEMENT string.
    ''' </summary>
    Protected ReadOnly Property ArenaControlType() As Integer
        Get
            Return 3
        End Get
    End Property
    Protected Overrides ReadOnly Property TypeColumn() As Integer
        Get
            Return 4
        End Get
    End Property
    Protected Overrides ReadOnly Property LowerBoundColumn() As Integer
        Get
            Return 5
        End Get
    End Property
    Protected Overrides ReadOnly Property SuggestedValueColumn() As Integer
        Get
            Return 6
        End Get
    End Property
    Protected Overrides ReadOnly Property UpperBoundColumn() As Integer
        Get
            Return 7
        End Get
    End Property
    Protected Overrides ReadOnly Property StepSizeColumn() As Integer
        Get
            Return 8
        End Get
    End Property
    Protected Overrides ReadOnly Property DescrColumn() As Integer
        Get
            Return 9
        End Get
    End Property
    ''' <summary>
    ''' Holds the DecisionVariable object, so handlers recover the variable from a row without
    ''' searching.
    ''' </summary>
    Protected Overrides ReadOnly Property TagColumn() As Integer
        Get
            Return 10
        End Get
    End Property

    Protected Overrides ReadOnly Property MaxGridHeight() As Integer
        Get
            ' Leaves room under the grid for the add-array button plus a 16-pixel gap above
            ' Panel1; e.g. Panel1 at Y 400, grid top 40 and button height 24 give 400 - 40 - 24 -
            ' 16 = 320.
            Return (Panel1.Location.Y - VarListGrid.Top - BtnAddArray.Height - 16)
        End Get
    End Property

    ' customize the form
    Protected Overrides Sub InitForm()
        Try
            Dim listString As System.Resources.ResourceManager
            Dim controlsCaption As String
            listString = New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            ' set window and caption
            controlsCaption = listString.GetString("STR_CONTROLS")
            ' An empty category gives the plain controls caption; otherwise the category name is
            ' appended to the label and used as the grid caption prefix.
            If (m_category.Length = 0) Then
                LabelVariable.Text = controlsCaption
                VarListGrid.Caption = controlsCaption & " " & listString.GetString("STR_SUMMARY")
            Else
                LabelVariable.Text = controlsCaption & " " & m_category
                VarListGrid.Caption = m_category & " " & listString.GetString("STR_SUMMARY")
            End If
            ' Set before the base InitForm call, so the button is already visible when the base
            ' setup runs.
            BtnAddArray.Visible = True
            MyBase.InitForm()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub ResizeGrid()
        MyBase.ResizeGrid()
        ' Keeps the add-array button aligned with the grid's left edge and 8 pixels below its
        ' bottom after every resize.
        BtnAddArray.Location = New System.Drawing.Point(VarListGrid.Location.X, VarListGrid.Top + VarListGrid.Height + 8)
    End Sub

    Protected Overrides Sub ResizeGridHeight()
        ' The height is capped by MaxGridHeight, which already reserves space for the button
        ' placed on the next line.
        Grid.SetGridHeight(VarListGrid, m_GridData, MaxGridHeight)
        BtnAddArray.Location = New System.Drawing.Point(VarListGrid.Location.X, VarListGrid.Top + VarListGrid.Height + 8)
    End Sub


    ' determine whether or not variable should be shown
    Protected Overrides Function ShowVariable(ByVal var As DecisionVariable) As Boolean
        ' An empty filter accepts everything; otherwise String.Equals compares case-sensitively,
        ' so a filter "Queue" rejects a variable in category "queue".
        If (m_category.Length = 0) Then
            Return (True)
        ElseIf String.Equals(m_category, var.SimulationVar.Category) Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ' fill columns in row from variable
    Protected Overrides Sub FillRow(ByVal row As DataRow, ByVal var As DecisionVariable)
        Dim varStrings As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)
        Try
            row(IncludeColumn) = var.Included
            row(CategoryColumn) = var.SimulationVar.Category
            row(NameColumn) = var.Name
            row(ArenaControlType) = var.SimulationVar.ControlTypeAsText
            ' Whole arrays show a fixed array label in the Type column instead of the variable's
            ' own type text.
            If var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY Then
                row(TypeColumn) = varStrings.GetString("STR_ARRAY")
            Else
                row(TypeColumn) = var.TypeAsText
            End If
            row(LowerBoundColumn) = var.LowerBound
            row(SuggestedValueColumn) = var.SuggestedValue
            row(UpperBoundColumn) = var.UpperBound
            row(StepSizeColumn) = var.DiscreteStepSizeAsText
            row(DescrColumn) = var.Description
            row(TagColumn) = var
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#Region " Select Events "

    ' called when selected row changes
    Protected Overrides Sub GridSelectChange()
        Dim i As Integer
        Dim var As DecisionVariable
        Try
            ' With exactly one row selected, the two buttons are mutually exclusive: a whole array
            ' enables add-array and disables modify, and any other variable does the reverse.
            If (VarListGrid.SelectedRows.Count = 1) Then
                var = VarListGrid.Columns(TagColumn).CellValue(VarListGrid.SelectedRows(0))
                If (var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY) Then
                    BtnAddArray.Enabled = True
                    ModifyBtn.Enabled = False
                Else
                    BtnAddArray.Enabled = False
                    ModifyBtn.Enabled = True
                End If
            Else
                ' With zero or several rows, add-array is disabled. Modify is disabled as soon as
                ' any selected row is a whole array. With no rows selected the loop does nothing
                ' and modify is enabled.
                BtnAddArray.Enabled = False
                For i = 0 To VarListGrid.SelectedRows.Count - 1
                    var = VarListGrid.Columns(TagColumn).CellValue(VarListGrid.SelectedRows(i))
                    If (var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY) Then
                        ModifyBtn.Enabled = False
                        Return
                    End If
                Next
                ModifyBtn.Enabled = True
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#End Region

#Region " Data modification "

    ' add variable to list
    Public Overrides Sub AddVariableToList(ByVal var As DecisionVariable)
        Dim row As DataRow
        Dim test As DecisionVariable
        Try
            ' Variables outside this form's category filter are ignored, and nothing is added
            ' before the grid has a data source.
            If Not ShowVariable(var) Then Return
            If VarListGrid.DataSource Is Nothing Then Return

            ' see if we already have a row for this variable
            For Each row In m_GridData.Rows
                test = row(TagColumn)
                If test Is var Then
                    SelectVariable(var)
                    Return
                End If
            Next

            ' The new row is filled, appended and selected. The grid is then resized to fit the
            ' extra row, and SetErrorProvider runs again for the changed list.
            row = m_GridData.NewRow()
            FillRow(row, var)
            m_GridData.Rows.Add(row)
            SelectVariable(var)

            ResizeGrid()
            SetErrorProvider()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#End Region

    Protected Overrides Sub CreateVariablesDataTable()
        Try
            Dim column As DataColumn
            Dim booleanType As Type
            Dim stringType As Type
            Dim objectType As Type
            Dim doubleType As Type
            Dim listString As ResourceManager
            Dim uiString As String

            listString = New ResourceManager(MyStrings, Me.GetType().Assembly)

            ' Create a new DataTable.
            m_GridData = New DataTable("VariableGridList")

            ' Column types decide what the grid accepts: bounds and suggested value are Double,
            ' step size is text from DiscreteStepSizeAsText, and the tag is Object.
            booleanType = Type.GetType("System.Boolean")
            stringType = Type.GetType("System.String")
            doubleType = Type.GetType("System.Double")
            objectType = Type.GetType("System.Object")

            ' column 0 -- Included
            uiString = listString.GetString("STR_INCLUDED")
            column = New DataColumn(uiString, booleanType)
            m_GridData.Columns.Add(column)

            ' column 1 -- Category
            uiString = listString.GetString("STR_CATEGORY")
            column = New DataColumn(uiString, stringType)
            m_GridData.Columns.Add(column)

            ' column 2 -- Name 
            uiString = listString.GetString("STR_NAME")
            column = New DataColumn(uiString, stringType)
            m_GridData.Columns.Add(column)

            ' column 3 -- Element
            uiString = listString.GetString("STR_ELEMENT")
            column = New DataColumn(uiString, stringType)
            m_GridData.Columns.Add(column)

            ' column 4 -- Type 
            uiString = listString.GetString("STR_TYPE")
            column = New DataColumn(uiString, stringType)
            m_GridData.Columns.Add(column)

            ' column 5 -- LB
            uiString = listString.GetString("STR_LB")
            column = New DataColumn(uiString, doubleType)
            m_GridData.Columns.Add(column)

            ' column 6 -- Suggested Value
            uiString = listString.GetString("STR_SUGGVAL")
            column = New DataColumn(uiString, doubleType)
            m_GridData.Columns.Add(column)


            ' column 7 -- UB
            uiString = listString.GetString("STR_UB")
            column = New DataColumn(uiString, doubleType)
            m_GridData.Columns.Add(column)

            ' column 8 -- Step
            uiString = listString.GetString("STR_STEP")
            column = New DataColumn(uiString, stringType)
            m_GridData.Columns.Add(column)

            ' column 9 -- Descr
            uiString = listString.GetString("STR_DESCR")
            column = New DataColumn(uiString, stringType)
            m_GridData.Columns.Add(column)

            ' column 10 -- Internal tag
            column = New DataColumn("Internal Tag", objectType)
            m_GridData.Columns.Add(column)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub SetGridProperties()
        MyBase.SetGridProperties()
        ' Runs after the base settings, so hiding the category column for a filtered list is
        ' applied last.
        If (m_category.Length > 0) Then VarListGrid.Splits(0).DisplayColumns(CategoryColumn).Visible = False
    End Sub

    Private Sub ArenaVariableListForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim row As DataRow
        Dim var As DecisionVariable

        Try
            ' Each activation rewrites only the Included column from its variable, so inclusion
            ' changed while another form was active shows here; other columns keep the values
            ' FillRow wrote.
            For Each row In m_GridData.Rows
                var = row(TagColumn)
                row(IncludeColumn) = var.Included
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#Region " Cell Style Events "

    ' fetch cell style for a cell
    Protected Overrides Sub CellStyle(ByVal e As FetchCellStyleEventArgs)
        Dim var As DecisionVariable
        Try
            var = VarListGrid.Columns(TagColumn).CellValue(e.Row)

            ' For a whole array only the include cell is greyed, matching
            ' SimulationVariable.AllowInclude being False for arrays. For other variables an
            ' invalid one has every cell except include painted yellow with black text.
            If var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY Then
                If e.Col = IncludeColumn Then
                    e.CellStyle.BackColor = Color.LightGray
                End If
            Else
                If (e.Col <> IncludeColumn) Then
                    If (Not var.Valid) Then
                        e.CellStyle.BackColor = Color.Yellow
                        e.CellStyle.ForeColor = Color.Black
                    End If
                End If
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

#End Region

    Protected Overrides Sub AddArrayElement()
        Dim selectDlg As ArenaSelectArrayElementForm
        Dim arrayVar As DecisionVariable
        Dim parent As ArenaExplorerForm

        Try
            ' The selection is checked again because the button can be pressed in a state
            ' GridSelectChange did not set; an invalid state disables the button and stops.
            If (VarListGrid.SelectedRows.Count <> 1) Then
                BtnAddArray.Enabled = False
                Exit Sub
            End If
            arrayVar = VarListGrid.Columns(TagColumn).CellValue(VarListGrid.SelectedRows(0))
            If (arrayVar.SimulationVar.ArrayType <> SimulationVariable.ArenaVarElementType.ARRAY) Then
                BtnAddArray.Enabled = False
                Exit Sub
            End If
            selectDlg = New ArenaSelectArrayElementForm(arrayVar)
            Try
                If selectDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' The MDI parent is converted to ArenaExplorerForm to reach
                    ' AddArrayElementVariable with the chosen dimensions; only an OK result adds
                    ' anything.
                    parent = MdiParent
                    parent.AddArrayElementVariable(arrayVar, selectDlg.Dimension1, selectDlg.Dimension2)
                End If
                selectDlg.Close()
            Finally
                ' Dispose sits in Finally, so the dialog is released even when adding the element
                ' throws before Close runs.
                selectDlg.Dispose()
            End Try
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

End Class
