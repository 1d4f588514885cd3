' Shows the problem's objectives as an MDI child form, with one grid row per objective built from
' a DataTable whose hidden last column holds the objective object itself. The parent ExplorerForm
' performs adding, editing, deleting and printing, and this form offers AddObjectiveToList,
' UpdateObjectiveInList and DeleteObjective to keep the table in step. Every row lookup compares
' that hidden reference, and UpdateIncludes writes the checkbox states back into each objective's
' Active flag. Checking one box clears the others. An error icon appears while any checked
' objective has an invalid expression.
Option Explicit On 

Imports C1.Win.C1TrueDBGrid


Partial Public Class ObjectiveListForm
	Inherits System.Windows.Forms.Form


#Region "Private Declarations"

	Protected m_MyStrings As String
	Protected m_Objs As ObjectiveCollection
	Protected m_Problem As ProblemDefinition
	Protected m_GridData As DataTable


	''' <summary>
	''' InitializeComponent must run before CreateObjectiveDataTable, because that method binds and
	''' styles ObjectiveListGrid. The parent must be an ExplorerForm, because later handlers cast
	''' MdiParent back to it.
	''' </summary>
	Public Sub New(ByVal parent As ExplorerForm)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		Me.CreateObjectiveDataTable()
		m_Objs = Nothing
		MdiParent = parent
	End Sub


	' Columns
	Protected Overridable ReadOnly Property SelectColumn() As Integer
		Get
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

	Protected Overridable ReadOnly Property GoalColumn() As Integer
		Get
			Return 3
		End Get
	End Property

	Protected Overridable ReadOnly Property DescrColumn() As Integer
		Get
			Return 4
		End Get
	End Property

	Protected Overridable ReadOnly Property ExpressionColumn() As Integer
		Get
			Return 5
		End Get
	End Property

	Protected Overridable ReadOnly Property TagColumn() As Integer
		Get
			Return 6
		End Get
	End Property

	' Resource Strings
	Protected Overridable ReadOnly Property MyStrings() As String
		Get
			Return "QualaVan.OptQuestNETApp.ObjectiveListFormStrings"
		End Get
	End Property

#End Region

#Region "Computed Properties"
	''' <summary>
	''' Leaves an 8-pixel gap above Panel1. For example, with Panel1 at Y=400 and the grid top at
	''' 20, the result is 400-20-8 = 372.
	''' </summary>
	Protected ReadOnly Property MaxGridHeight() As Integer
		Get
			Return Panel1.Location.Y - (ObjectiveListGrid.Top) - 8
		End Get
	End Property

	''' <summary>
	''' Uses the same 8-pixel margin, measured against the form's full width.
	''' </summary>
	Protected ReadOnly Property MaxGridWidth() As Integer
		Get
			Return Width - (ObjectiveListGrid.Left) - 8
		End Get
	End Property
#End Region

#Region "Interface Properties"

	Public Property Problem() As ProblemDefinition
		Get
			Return m_Problem
		End Get
		Set(ByVal Value As ProblemDefinition)
			m_Problem = Value
		End Set
	End Property


#End Region

#Region "Interface Methods"
	''' <summary>
	''' Most column headers are localized text from the MyStrings resource, so code must index
	''' columns by position rather than by name. Any exception is only displayed, which can leave
	''' m_GridData partly built.
	''' </summary>
	Protected Overridable Sub CreateObjectiveDataTable()
		Dim dataColumn As DataColumn
		Dim i As Integer
		Dim selectStr As System.Resources.ResourceManager
		Try

			selectStr = New System.Resources.ResourceManager(Me.MyStrings, Me.GetType.Assembly)

			m_GridData = New DataTable("ObjectiveList")

			' Add the columns
			' Column 0: Selected
			dataColumn = New DataColumn(selectStr.GetString("STR_SELECT"), System.Type.GetType("System.Boolean"))
			m_GridData.Columns.Add(dataColumn)

			' Column 1: Name
			dataColumn = New DataColumn(selectStr.GetString("STR_NAME"), System.Type.GetType("System.String"))
			m_GridData.Columns.Add(dataColumn)

			' Column 2: Linear
			dataColumn = New DataColumn(selectStr.GetString("STR_LINEAR"), System.Type.GetType("System.String"))
			m_GridData.Columns.Add(dataColumn)

			' Column 3: Goal
			dataColumn = New DataColumn(selectStr.GetString("STR_GOAL"), System.Type.GetType("System.String"))
			m_GridData.Columns.Add(dataColumn)

			' Column 4: Description
			dataColumn = New DataColumn(selectStr.GetString("STR_DESCR"), System.Type.GetType("System.String"))
			m_GridData.Columns.Add(dataColumn)

			' Column 5: Expression
			dataColumn = New DataColumn(selectStr.GetString("STR_EXPRESSION"), System.Type.GetType("System.String"))
			m_GridData.Columns.Add(dataColumn)

			' Column 6: Pointer to the objective
			dataColumn = New DataColumn("Internal Tag", System.Type.GetType("System.Object"))
			m_GridData.Columns.Add(dataColumn)

			Me.ObjectiveListGrid.DataSource = m_GridData

			' change the select box to a checkbox
			ObjectiveListGrid.Columns(Me.SelectColumn).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox

			' hide the tag column
			Me.ObjectiveListGrid.Splits(0).DisplayColumns(TagColumn).Visible = False

			' sort the grid by the name column
			Me.ObjectiveListGrid.Columns(NameColumn).SortDirection = C1.Win.C1TrueDBGrid.SortDirEnum.Ascending

			' set the fetch style property so the values
			' will be checked whenever data is displayed
			With Me.ObjectiveListGrid.Splits(0)
				' Starting at 1 leaves the checkbox column out of FetchCellStyle, so only the
				' other columns turn yellow for an invalid expression.
				For i = 1 To Me.ObjectiveListGrid.Columns.Count - 1
					.DisplayColumns(i).FetchStyle = True
				Next
			End With
		Catch theException As Exception
			Call OptQuestEx.ShowException(theException)
		End Try
	End Sub

	''' <summary>
	''' Linear and goal flags are stored as localized display words, not booleans, so only the
	''' select and tag columns hold typed values.
	''' </summary>
	Protected Overridable Sub FillRow(ByVal row As DataRow, ByVal obj As Objective)
		Dim theStrings As System.Resources.ResourceManager
		theStrings = New System.Resources.ResourceManager(Me.MyStrings, Me.GetType.Assembly)
		Try
			row(SelectColumn) = obj.Active
			row(NameColumn) = obj.Name
			If obj.LinearExpression Then
				row(LinearColumn) = theStrings.GetString("STR_LINEAR")
			Else
				row(LinearColumn) = theStrings.GetString("STR_NONLINEAR")
			End If
			If obj.Maximize Then
				row(GoalColumn) = theStrings.GetString("STR_MAX")
			Else
				row(GoalColumn) = theStrings.GetString("STR_MIN")
			End If
			row(DescrColumn) = obj.Description
			row(ExpressionColumn) = obj.Expression
			' Storing the reference here is what makes the identity test in FindObjectiveInGrid
			' work.
			row(TagColumn) = obj
		Catch e As Exception
			Call OptQuestEx.ShowException(e)
		End Try
	End Sub

	''' <summary>
	''' The form size comes first, because MaxGridWidth and MaxGridHeight are derived from the
	''' current layout.
	''' </summary>
	Public Sub ResizeForm(ByVal size As System.Drawing.Size)
		Me.Size = size
		ResizeGrid()
	End Sub
	Private Sub ResizeGrid()
		Grid.SetGridWidth(Me.ObjectiveListGrid, MaxGridWidth)
		Grid.SetGridHeight(Me.ObjectiveListGrid, m_GridData, MaxGridHeight)
	End Sub


	''' <summary>
	''' The row's check comes from obj.Active. Autosizing and resizing happen after the row is added
	''' so the new content is measured, and EnableButtons turns Modify and Delete on once a row
	''' exists.
	''' </summary>
	Public Sub AddObjectiveToList(ByVal obj As Objective)
		Try
			Dim row As DataRow

			row = m_GridData.NewRow
			FillRow(row, obj)
			m_GridData.Rows.Add(row)

			If obj.NewObjective Then
				' only clear existing checks if this is the first time
				' the objective was added.  This prevents other 
				' objectives that were just edited from being deleted
				ClearMultipleChecks(obj)
			End If

			Grid.ColumnAutoSize(Me.ObjectiveListGrid)
			ResizeGrid()
			EnableButtons()
		Catch theException As Exception
			Call OptQuestEx.ShowException(theException)
		End Try
	End Sub

	''' <summary>
	''' Scans linearly and compares references, not names. Two different objects with equal names
	''' are distinct rows, and Nothing is returned when no row holds obj.
	''' </summary>
	Private Function FindObjectiveInGrid(ByVal obj As Objective) As DataRow
		Dim row As DataRow
		Dim i As Integer
		For i = 0 To m_GridData.Rows.Count - 1
			row = m_GridData.Rows(i)
			If row(TagColumn) Is obj Then
				Return row
			End If
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Does nothing when obj is not in the grid. Otherwise it refreshes the row in place and
	''' re-checks the error icon, since the expression may have changed.
	''' </summary>
	Public Sub UpdateObjectiveInList(ByVal obj As Objective)
		Dim row As DataRow
		row = FindObjectiveInGrid(obj)
		If Not (row Is Nothing) Then
			FillRow(row, obj)
			Grid.ColumnAutoSize(Me.ObjectiveListGrid)
			ResizeGrid()
			SetErrorProvider()
		End If
	End Sub
	''' <summary>
	''' InitForm is a hook for derived forms and runs before the buttons and size are set.
	''' </summary>
	Private Sub ObjectiveListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.InitForm()
		Me.EnableButtons()
		Dim parent As ExplorerForm = MdiParent
		ResizeForm(parent.ChildSize)
	End Sub

	Protected Overridable Sub InitForm()
		' this is here for child classes
	End Sub

	Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
		Dim parent As ExplorerForm = MdiParent
		parent.AddNewObjective()
	End Sub

	Private Sub ModifyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyBtn.Click
		EditSelectedObjective()
	End Sub
	''' <summary>
	''' Takes the objective from the hidden column of the grid's current row. It depends on at least
	''' one row existing, which EnableButtons and the double-click guard ensure.
	''' </summary>
	Private Sub EditSelectedObjective()
		Dim parent As ExplorerForm
		Dim obj As Objective
		parent = MdiParent
		obj = ObjectiveListGrid.Columns(TagColumn).CellValue(ObjectiveListGrid.Row)
		parent.EditObjective(obj)
	End Sub
	''' <summary>
	''' Copies each row's checkbox into its objective's Active property. This is the only place
	''' where grid checks reach the objectives.
	''' </summary>
	Public Sub UpdateIncludes()
		Dim row As DataRow
		Dim i As Integer
		Dim obj As Objective
		For i = 0 To m_GridData.Rows.Count - 1
			row = m_GridData.Rows(i)
			obj = row(TagColumn)
			obj.Active = Convert.ToBoolean(row(SelectColumn))
		Next

	End Sub

	Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
		Dim parent As ExplorerForm
		Dim obj As Objective
		parent = MdiParent
		obj = ObjectiveListGrid.Columns(TagColumn).CellValue(ObjectiveListGrid.Row)
		parent.DeleteObjective(obj)
	End Sub

	''' <summary>
	''' Deletes the row found by reference, then refreshes the error icon, button state and grid
	''' height, which all depend on the remaining rows.
	''' </summary>
	Public Sub DeleteObjective(ByVal obj As Objective)
		Dim row As DataRow
		row = FindObjectiveInGrid(obj)
		row.Delete()
		SetErrorProvider()
		EnableButtons()
		ResizeGrid()
	End Sub

	''' <summary>
	''' Only the checkbox can change, so text columns always reflect the objective as last written
	''' by FillRow.
	''' </summary>
	Private Sub ObjectiveListGrid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles ObjectiveListGrid.BeforeColEdit
		' don't allow editing except for the check box
		If e.ColIndex <> SelectColumn Then
			e.Cancel = True
		End If
	End Sub

	Private Sub ObjectiveListGrid_ColResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColResizeEventArgs) Handles ObjectiveListGrid.ColResize
		ResizeGridHeight()
	End Sub
	Protected Overridable Sub ResizeGridHeight()
		Grid.SetGridHeight(Me.ObjectiveListGrid, m_GridData, MaxGridHeight)
	End Sub
	Private Sub ObjectiveListGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjectiveListGrid.DoubleClick
		If (m_GridData.Rows.Count > 0) Then
			EditSelectedObjective()
		End If
	End Sub

	''' <summary>
	''' Acts only on the checkbox column. When a box becomes checked, the objective is validated and
	''' all other checks are cleared, so one row stays checked. The error icon is refreshed whether
	''' the box was checked or cleared.
	''' </summary>
	Private Sub ObjectiveListGrid_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles ObjectiveListGrid.AfterColUpdate
		Dim obj As Objective = Nothing
		If e.ColIndex = SelectColumn Then
			If CBool(ObjectiveListGrid.Item(ObjectiveListGrid.Row, SelectColumn)) Then
				Try
					obj = ObjectiveListGrid.Item(ObjectiveListGrid.Row, TagColumn)
					m_Problem.ValidateObjective(obj)
				Catch ex As com.qualavan.optquest.COptQuestException
					' nothing to do here - objective.state dictates behavior
				Catch theException As Exception
					Call OptQuestEx.ShowException(theException)
				End Try
				' Runs even when validation throws, so a single check remains regardless of the
				' result.
				ClearMultipleChecks(obj)
			End If
			SetErrorProvider()
		End If
	End Sub

	''' <summary>
	''' Unchecks every row whose tag is not theObj, and leaves theObj's own row unchanged.
	''' </summary>
	Private Sub ClearMultipleChecks(ByVal theObj As Objective)
		Dim row As DataRow
		Dim i As Integer

		Try
			For i = 0 To m_GridData.Rows.Count - 1
				row = m_GridData.Rows(i)
				If Not row(TagColumn) Is theObj Then
					row(SelectColumn) = False
				End If
			Next
		Catch theException As Exception
			Call OptQuestEx.ShowException(theException)
		End Try
	End Sub

	''' <summary>
	''' Runs for each displayed cell of columns 1 onward and reads the objective from the same grid
	''' row. It colours rows whose ValidExpression is False.
	''' </summary>
	Private Sub ObjectiveListGrid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles ObjectiveListGrid.FetchCellStyle
		' check if the objective expression is valid
		' if not, make the row yellow
		Dim obj As Objective
		Try
			obj = ObjectiveListGrid.Columns(TagColumn).CellValue(e.Row)
			If Not obj.ValidExpression Then
				e.CellStyle.BackColor = Color.Yellow
				e.CellStyle.ForeColor = Color.Black
			End If
		Catch theException As Exception
			Call OptQuestEx.ShowException(theException)
		End Try

	End Sub

	''' <summary>
	''' The error is cleared first and then set for the first checked row with an invalid
	''' expression. For example, if row A is checked and valid and row B is checked and invalid, the
	''' message shows. If B is unchecked, the icon stays cleared.
	''' </summary>
	Private Sub SetErrorProvider()
		' check if any objective is active but has an invalid expression.
		' if so, display an error message
		Dim i As Integer
		Dim obj As Objective
		Dim row As DataRow
		Dim theStrings As System.Resources.ResourceManager

		Try
			ErrorProvider1.SetIconAlignment(Me.ObjectiveListGrid, System.Windows.Forms.ErrorIconAlignment.TopLeft)
			ErrorProvider1.SetError(Me.ObjectiveListGrid, "")
			For i = 0 To m_GridData.Rows.Count - 1
				row = m_GridData.Rows(i)
				obj = row(TagColumn)
				If CBool(row(SelectColumn)) AndAlso Not obj.ValidExpression Then
					theStrings = New System.Resources.ResourceManager(Me.MyStrings, Me.GetType.Assembly)
					ErrorProvider1.SetError(Me.ObjectiveListGrid, theStrings.GetString("STR_ERRORINEXP"))
					Exit For
				End If
			Next
		Catch theException As Exception
			Call OptQuestEx.ShowException(theException)
		End Try
	End Sub

	''' <summary>
	''' The parent's CurrentFile is passed along with the grid to Grid.PrintGrid.
	''' </summary>
	Public Sub Print()
		Try
			Dim parent As ExplorerForm
			parent = Me.MdiParent
			Grid.PrintGrid(Me.ObjectiveListGrid, parent.CurrentFile)
		Catch theException As Exception
			Call OptQuestEx.ShowException(theException)
		End Try
	End Sub

	''' <summary>
	''' Modify and Delete read the current row's tag, so they are disabled when the table is missing
	''' or empty.
	''' </summary>
	Private Sub EnableButtons()
		Dim enabled As Boolean
		If m_GridData Is Nothing Then
			enabled = False
		ElseIf m_GridData.Rows.Count = 0 Then
			enabled = False
		Else
			enabled = True
		End If
		ModifyBtn.Enabled = enabled
		DeleteBtn.Enabled = enabled
	End Sub


#End Region


	''' <summary>
	''' Rebinding makes the grid read m_GridData again, so cell styles are fetched anew for
	''' objectives that may have changed while another form was active.
	''' </summary>
	Private Sub ObjectiveListForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' display error provider here - if you do it in the 
		' load section, the icon won't display
		SetErrorProvider()
		Me.ObjectiveListGrid.Rebind(True)
	End Sub
End Class
