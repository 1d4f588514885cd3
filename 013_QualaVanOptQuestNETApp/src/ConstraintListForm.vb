' Shows a problem's constraints as an MDI child form, in a grid bound to a DataTable whose hidden
' last column holds each Constraint object. The parent ExplorerForm keeps the table in step by
' calling AddConstraintToList, UpdateConstraintInList and DeleteConstraint, and each of these
' finds rows by object reference. The Add, Modify and Delete buttons only pass the request on to
' that parent. Only the include checkbox can be edited. Ticking it validates the constraint
' through Problem, and SetErrorProvider then flags the grid if any included constraint has an
' invalid expression.
Option Strict On
Option Explicit On 
Option Infer Off

Imports C1.Win.C1TrueDBGrid
Imports System.Data
Imports System.Drawing
Imports System.ComponentModel
Imports System.Resources

''' <summary>
''' The column-index properties must match the order in which CreateConstraintDataTable adds
''' columns, because the grid is bound to the table and both are addressed by position.
''' </summary>
Public Class ConstraintListForm
    Inherits System.Windows.Forms.Form

    Protected m_MyStrings As String

    ''' <summary>
    ''' Used only when an include checkbox is ticked, so Problem must be set before the user can
    ''' edit that column.
    ''' </summary>
    Private m_problem As ProblemDefinition

    ' Internal reference to the data table used by the grid
    Protected m_GridData As DataTable

    ''' <summary>
    ''' The table is built after InitializeComponent because it binds and configures
    ''' ConstraintListGrid. The Load handler later casts MdiParent to ExplorerForm, so the parent
    ''' given here must be that form.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New()

        InitializeComponent()

        CreateConstraintDataTable()

        Me.MdiParent = parent
    End Sub

#Region "My Form Stuff"

    ' Reference to the grid columns
    Protected Overridable ReadOnly Property IncludeColumn() As Integer
        Get
            ' Positions 0 to 5 follow the order of the Columns.Add calls: include, name, type,
            ' description, expression, tag.
            Return 0
        End Get
    End Property

    Protected Overridable ReadOnly Property NameColumn() As Integer
        Get
            Return 1
        End Get
    End Property

    Protected Overridable ReadOnly Property LinearColumn() As Integer
        Get
            Return 2
        End Get
    End Property

    Protected Overridable ReadOnly Property DescrColumn() As Integer
        Get
            Return 3
        End Get
    End Property

    Protected Overridable ReadOnly Property ExpressionColumn() As Integer
        Get
            Return 4
        End Get
    End Property

    Protected Overridable ReadOnly Property TagColumn() As Integer
        Get
            Return 5
        End Get
    End Property

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            ' The ResourceManager looks up this base name in the assembly of the runtime type, so
            ' a derived form in another assembly reads its own strings.
            Return "QualaVan.OptQuestNETApp.ConstraintListFormStrings"
        End Get
    End Property

    Protected ReadOnly Property MaxGridHeight() As Integer
        Get
            ' Leaves an 8-pixel gap above Panel1. For example, Panel1 at Y=300 and a grid top of
            ' 40 give a height of 252.
            Return (Panel1.Location.Y - (ConstraintListGrid.Top) - 8)
        End Get
    End Property

    Protected ReadOnly Property MaxGridWidth() As Integer
        Get
            Return (Me.Width - ConstraintListGrid.Left - 8)
        End Get
    End Property

    Public Property Problem() As ProblemDefinition
        Get
            Return m_problem
        End Get
        Set(ByVal Value As ProblemDefinition)
            m_problem = Value
        End Set
    End Property

#End Region


#Region "Setup Form and Grid"

    ' Set up the form and data table
    Protected Overridable Sub CreateConstraintDataTable()
        Try
            Dim myResources As ResourceManager
            myResources = New ResourceManager(Me.MyStrings, Reflection.Assembly.GetAssembly(Me.GetType))

            ' Create a new datatable
            m_GridData = New DataTable("ConstraintList")

            Dim column As DataColumn
            ' Create a column for all of the field values of the objective function.
            column = New DataColumn(myResources.GetString("STR_INCLUDED"), System.Type.GetType("System.Boolean"))
            m_GridData.Columns.Add(column)

            column = New DataColumn(myResources.GetString("STR_NAME"), System.Type.GetType("System.String"))
            m_GridData.Columns.Add(column)

            column = New DataColumn(myResources.GetString("STR_TYPE"), System.Type.GetType("System.String"))
            m_GridData.Columns.Add(column)

            column = New DataColumn(myResources.GetString("STR_DESCR"), System.Type.GetType("System.String"))
            m_GridData.Columns.Add(column)

            column = New DataColumn(myResources.GetString("STR_EXPRESSION"), System.Type.GetType("System.String"))
            m_GridData.Columns.Add(column)

            ' The column is typed Object so that it can hold the Constraint itself rather than a
            ' copy of its fields.
            column = New DataColumn("Internal Tag", System.Type.GetType("System.Object"))
            m_GridData.Columns.Add(column)

            ' Grid layout code
            ConstraintListGrid.DataSource = m_GridData

            ConstraintListGrid.Columns(IncludeColumn).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox

            ' Hide the last column with the constraint object
            ConstraintListGrid.Splits(0).DisplayColumns(TagColumn).Visible = False

            ' This sets the grid's sort direction on the name column.
            ConstraintListGrid.Columns(NameColumn).SortDirection = C1.Win.C1TrueDBGrid.SortDirEnum.Ascending

            With ConstraintListGrid.Splits(0)
                Dim I As Integer
                ' The loop starts at 1, so FetchCellStyle fires for every visible column except
                ' the checkbox, and invalid rows are highlighted everywhere but there.
                For I = 1 To ConstraintListGrid.Columns.Count - 1
                    .DisplayColumns(I).FetchStyle = True
                Next
            End With

            ' ResizeGrid reads m_GridData, so it can only run once the table exists.
            ResizeGrid()

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Fills all six cells of a new or existing row. A failure is shown to the user rather than
    ''' rethrown, so the caller carries on with whatever cells were set.
    ''' </summary>
    Protected Overridable Sub FillRow(ByVal row As DataRow, ByVal con As Constraint)
        Dim myResources As ResourceManager
        myResources = New ResourceManager(Me.MyStrings, Reflection.Assembly.GetAssembly(Me.GetType))

        Try
            row.Item(IncludeColumn) = con.Included
            row.Item(NameColumn) = con.Name
            If con.LinearExpression Then
                row.Item(LinearColumn) = myResources.GetString("STR_LINEAR")
            Else
                row.Item(LinearColumn) = myResources.GetString("STR_NONLINEAR")
            End If
            row.Item(DescrColumn) = con.Description
            row.Item(ExpressionColumn) = con.Expression
            ' Storing the object lets FindConstraintInGrid, the buttons and the style handler get
            ' back to the Constraint.
            row.Item(TagColumn) = con
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub ResizeForm(ByVal size As Size)
        ' Need to resize the form
        Me.Size = size

        ' Resize the contained components
        ResizeGrid()
    End Sub

    Private Sub ResizeGrid()
        ' Set the grid height to make everything visible onscreen 
        Grid.SetGridWidth(ConstraintListGrid, MaxGridWidth)

        ' The height is derived from the number of rows in m_GridData, capped by MaxGridHeight.
        Grid.SetGridHeight(ConstraintListGrid, m_GridData, MaxGridHeight)
    End Sub

#End Region

#Region "Constraint Changes"

    ''' <summary>
    ''' The row is filled before Rows.Add so the grid never shows it empty. The buttons are
    ''' refreshed afterwards because the row count has just risen above zero.
    ''' </summary>
    Public Sub AddConstraintToList(ByVal con As Constraint)
        Try
            Dim row As DataRow
            row = m_GridData.NewRow

            FillRow(row, con)

            m_GridData.Rows.Add(row)
            Grid.ColumnAutoSize(ConstraintListGrid)

            ResizeGrid()
            EnableButtons()
            SetErrorProvider()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A constraint that is not in the grid is silently ignored. The buttons are left alone because
    ''' the row count does not change.
    ''' </summary>
    Public Sub UpdateConstraintInList(ByVal con As Constraint)
        Dim row As DataRow
        row = FindConstraintInGrid(con)

        If Not row Is Nothing Then
            FillRow(row, con)
            Grid.ColumnAutoSize(ConstraintListGrid)
            ResizeGrid()
            SetErrorProvider()
        End If
    End Sub

    ''' <summary>
    ''' Does a linear scan comparing the tag cell by reference, so two equal-looking constraints are
    ''' still told apart. Returns Nothing when there is no match.
    ''' </summary>
    Private Function FindConstraintInGrid(ByVal con As Constraint) As DataRow
        Dim I As Integer
        For I = 0 To m_GridData.Rows.Count - 1
            Dim row As DataRow = m_GridData.Rows(I)
            If row.Item(TagColumn) Is con Then
                Return row
            End If
        Next
        Return Nothing
    End Function


    Private Sub EditSelectedConstraint()
        Dim explorer As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ' The grid's current row supplies the constraint, read from the hidden tag column.
        Dim con As Constraint = CType(ConstraintListGrid.Columns(TagColumn).CellValue(ConstraintListGrid.Row), Constraint)

        explorer.EditConstraint(con)
    End Sub

#End Region

#Region "Form Event Handlers"

    Private Sub ConstraintListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize the controls on the form
        InitForm()

        ' Set the enable/disable state of the buttons on the form
        EnableButtons()

        Dim explorer As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ' Applies the parent's child size once the form is loaded, which also resizes the grid.
        ResizeForm(explorer.ChildSize)
    End Sub

    ''' <summary>
    ''' An empty hook that derived forms can override. It runs on Load, before the buttons are
    ''' enabled.
    ''' </summary>
    Protected Overridable Sub InitForm()
    End Sub

    Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        Dim explorer As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ' No row is added here; rows appear only when AddConstraintToList is called.
        explorer.AddNewConstraint()
    End Sub

    Private Sub ModifyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyBtn.Click
        EditSelectedConstraint()
    End Sub

    ''' <summary>
    ''' Copies the checkbox values from the table back onto the Constraint objects. Until this runs,
    ''' toggling a checkbox changes only the table.
    ''' </summary>
    Public Sub UpdateIncludes()
        Dim I As Integer
        For I = 0 To m_GridData.Rows.Count - 1
            Dim row As DataRow = m_GridData.Rows(I)
            Dim con As Constraint = CType(row.Item(TagColumn), Constraint)
            con.Included = Convert.ToBoolean(row.Item(IncludeColumn))
        Next
    End Sub

    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        Dim explorer As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        Dim con As Constraint = CType(ConstraintListGrid.Columns(TagColumn).CellValue(ConstraintListGrid.Row), Constraint)

        explorer.DeleteConstraint(con)
    End Sub

    Public Sub DeleteConstraint(ByVal con As Constraint)
        Dim row As DataRow
        row = FindConstraintInGrid(con)
        ' FindConstraintInGrid returns Nothing for an unknown constraint, so the constraint passed
        ' in must already be in the list.
        row.Delete()

        ' Deleting the last row disables Modify and Delete.
        EnableButtons()

        ResizeGrid()
        SetErrorProvider()
    End Sub

    Private Sub ConstraintListGrid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles ConstraintListGrid.BeforeColEdit
        ' Every edit is cancelled except on the include column, which leaves the grid read-only
        ' apart from the checkbox.
        If e.ColIndex <> IncludeColumn Then
            e.Cancel = True
        End If
    End Sub

    Private Sub ConstraintListGrid_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ConstraintListGrid.AfterColUpdate
        If e.ColIndex = IncludeColumn Then
            ' Validate the constraint expression if it is included.
            Dim included As Boolean = CBool(ConstraintListGrid.Item(ConstraintListGrid.Row, IncludeColumn))
            If (included) Then
                Try
                    Dim con As Constraint = CType(ConstraintListGrid.Item(ConstraintListGrid.Row, TagColumn), Constraint)
                    ' A COptQuestException here is dropped on purpose. SetErrorProvider, called
                    ' below, reports invalid expressions from each constraint's ValidExpression.
                    m_problem.ValidateConstraint(con)
                Catch ex As com.qualavan.optquest.COptQuestException
                    ' Ignore this.  The error will be detected when 
                    ' the error provider is set.
                Catch ex As Exception
                    OptQuestEx.ShowException(ex)
                End Try
            End If

            ' Set out of date error indicator
            SetErrorProvider()
        End If
    End Sub

    Private Sub ConstraintListGrid_ColResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColResizeEventArgs) Handles ConstraintListGrid.ColResize
        ' This is the same value as MaxGridHeight, recomputed after the user resizes a column.
        Grid.SetGridHeight(ConstraintListGrid, m_GridData, Panel1.Location.Y - ConstraintListGrid.Top - 8)
    End Sub

    Private Sub ConstraintListGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConstraintListGrid.DoubleClick
        Try
            ' An empty table has no current row to edit.
            If (m_GridData.Rows.Count > 0) Then
                EditSelectedConstraint()
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub ConstraintListGrid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles ConstraintListGrid.FetchCellStyle
        Try
            ' Highlight the invalid constraint expression:
            Dim con As Constraint = CType(ConstraintListGrid.Columns(TagColumn).CellValue(e.Row), Constraint)
            If Not con.ValidExpression Then
                e.CellStyle.BackColor = Color.Yellow
                e.CellStyle.ForeColor = Color.Black
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error with an empty string, then sets one message for the whole grid at the first
    ''' row that is both included and invalid. For example, an excluded invalid row followed by an
    ''' included valid row leaves no icon. The include flag is taken from the table, not from
    ''' Constraint.Included.
    ''' </summary>
    Private Sub SetErrorProvider()
        Try
            ' Set the Error Provider
            ErrorProvider1.SetIconAlignment(ConstraintListGrid, Windows.Forms.ErrorIconAlignment.TopLeft)
            ErrorProvider1.SetError(ConstraintListGrid, "")
            For I As Integer = 0 To m_GridData.Rows.Count - 1
                Dim row As DataRow = m_GridData.Rows(I)
                Dim con As Constraint = CType(row.Item(TagColumn), Constraint)
                ' The include flag is read from each row in the loop.
                Dim included As Boolean = Convert.ToBoolean(row.Item(IncludeColumn))
                If (included AndAlso Not con.ValidExpression) Then
                    Dim myResources As ResourceManager
                    myResources = New ResourceManager(Me.MyStrings, Reflection.Assembly.GetAssembly(Me.GetType))
                    ErrorProvider1.SetError(ConstraintListGrid, myResources.GetString("STR_ERRORINEXP"))
                    Exit For
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub


    Public Sub Print()
        Try
            Dim explorer As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
            ' The current file of the parent form is passed along with the grid to PrintGrid.
            Grid.PrintGrid(ConstraintListGrid, explorer.CurrentFile)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Modify and Delete are enabled only when there is at least one row; the Add button is never
    ''' changed here.
    ''' </summary>
    Private Sub EnableButtons()
        Dim state As Boolean
        If m_GridData Is Nothing Then
            state = False
        ElseIf m_GridData.Rows.Count() = 0 Then
            state = False
        Else
            state = True
        End If
        ModifyBtn.Enabled = state
        DeleteBtn.Enabled = state
    End Sub

    Private Sub ConstraintListForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Validity may have changed while another form was active, so the error indicator is
        ' recomputed.
        SetErrorProvider()

        ' Rebinding refreshes the grid from the table so that the FetchCellStyle highlighting is
        ' applied again.
        ConstraintListGrid.Rebind(True)
    End Sub


#End Region

End Class
