''' <summary>
''' List of the responses (outputs) of the problem: a grid with an include check box for each
''' response, and buttons to include all or none. Subclasses define the grid's columns.
''' </summary>
Public Class OutputVariableListForm
    Inherits System.Windows.Forms.Form

#Region " Form Construction "

    ''' <summary>
    ''' Load iterates m_Outputs, so OutputVariables must be assigned between construction and
    ''' showing the form.
    ''' </summary>
    Public Sub New(ByVal parent As ExplorerForm)
        InitializeComponent()

        ' This overridable method is called from the base constructor, so a subclass override runs
        ' before the subclass's own field initializers and constructor body.
        CreateOutputDataTable()

        m_Outputs = Nothing

        ' As an MDI child of the explorer form, this form can rely on Load, Print and the resize
        ' code casting MdiParent back to ExplorerForm.
        MdiParent = parent
    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelOutputs As System.Windows.Forms.Label
    Friend WithEvents OutputListGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents BtnAddArray As System.Windows.Forms.Button
    Friend WithEvents SelectAllBtn As System.Windows.Forms.Button
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
        Me.LabelOutputs = New System.Windows.Forms.Label
        Me.OutputListGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.BtnAddArray = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SelectAllBtn = New System.Windows.Forms.Button
        Me.ClearAllBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.LabelOutputs.Location = New System.Drawing.Point(8, 8)
        Me.LabelOutputs.Size = New System.Drawing.Size(400, 20)
        Me.LabelOutputs.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.OutputListGrid.Location = New System.Drawing.Point(8, 32)
        Me.OutputListGrid.Size = New System.Drawing.Size(500, 200)
        Me.OutputListGrid.AllowUpdate = True
        Me.OutputListGrid.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.BtnAddArray.Location = New System.Drawing.Point(8, 240)
        Me.BtnAddArray.Size = New System.Drawing.Size(140, 24)
        Me.BtnAddArray.Text = rm.GetString("STR_ADDARRAY")
        Me.BtnAddArray.Visible = False
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Height = 40
        Me.SelectAllBtn.Location = New System.Drawing.Point(8, 8)
        Me.SelectAllBtn.Size = New System.Drawing.Size(100, 24)
        Me.SelectAllBtn.Text = rm.GetString("STR_SELECTALL")
        Me.ClearAllBtn.Location = New System.Drawing.Point(116, 8)
        Me.ClearAllBtn.Size = New System.Drawing.Size(100, 24)
        Me.ClearAllBtn.Text = rm.GetString("STR_CLEARALL")
        Me.Panel1.Controls.Add(Me.SelectAllBtn)
        Me.Panel1.Controls.Add(Me.ClearAllBtn)
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.OutputListGrid)
        Me.Controls.Add(Me.LabelOutputs)
        Me.Controls.Add(Me.BtnAddArray)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Text = rm.GetString("STR_RESPONSES")
        Me.ResumeLayout(False)
    End Sub

#End Region

#Region " Member Variables "

    ''' <summary>
    ''' The responses listed in the grid; Nothing until set through OutputVariables.
    ''' </summary>
    Protected m_Outputs As OutputVariableCollection
    ''' <summary>
    ''' The grid's data source. Each row holds the include flag, the name and, in the tag column,
    ''' the OutputVariable itself, which is how edits are mapped back to responses.
    ''' </summary>
    Protected m_GridData As System.Data.DataTable

#End Region

#Region " Properties "

    Public Property OutputVariables() As OutputVariableCollection
        Get
            Return m_Outputs
        End Get
        Set(ByVal Value As OutputVariableCollection)
            m_Outputs = Value
        End Set
    End Property

    ''' <summary>
    ''' The column indexes are shared by FillRow, UpdateIncludes, SetGridProperties and the edit
    ''' check; a subclass that adds columns overrides all three so that they keep matching the
    ''' table.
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

    Protected Overridable ReadOnly Property TagColumn() As Integer
        Get
            Return 2
        End Get
    End Property

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.OutputVariableListFormStrings"
        End Get
    End Property

    ''' <summary>
    ''' This is the height left above the button panel. With the panel at Y=360 and the grid top at
    ''' 32, it gives 360-32-8=320.
    ''' </summary>
    Protected Overridable ReadOnly Property MaxGridHeight() As Integer
        Get
            Return Panel1.Location.Y - OutputListGrid.Top - 8
        End Get
    End Property

    ''' <summary>
    ''' With a form width of 600 and the grid's left edge at 8, this gives 600-8-8=584.
    ''' </summary>
    Protected ReadOnly Property MaxGridWidth() As Integer
        Get
            Return Me.Width - OutputListGrid.Left - 8
        End Get
    End Property

#End Region

#Region " Protected Methods and Functions "

    ''' <summary>
    ''' This is a filter used by Load; the base form lists every response.
    ''' </summary>
    Protected Overridable Function ShowOutput(ByVal outvar As OutputVariable) As Boolean
        Return True
    End Function

    Protected Overridable Sub CreateOutputDataTable()
        Try
            Dim rm As New Resources.ResourceManager(MyStrings, Me.GetType.Assembly)
            m_GridData = New DataTable("OutputVariableGridList")
            ' Captions come from resources, but rows are addressed by index, so the order of these
            ' columns must match IncludeColumn, NameColumn and TagColumn.
            m_GridData.Columns.Add(New DataColumn(rm.GetString("STR_INCLUDED"), Type.GetType("System.Boolean")))
            m_GridData.Columns.Add(New DataColumn(rm.GetString("STR_NAME"), Type.GetType("System.String")))
            ' The column has type Object so that it can hold the OutputVariable reference for its
            ' row.
            m_GridData.Columns.Add(New DataColumn("Internal Tag", Type.GetType("System.Object")))
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overridable Sub FillRow(ByVal row As DataRow, ByVal outvar As OutputVariable)
        Try
            row(IncludeColumn) = outvar.Included
            row(NameColumn) = outvar.Name
            row(TagColumn) = outvar
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Overridable Sub AddOutputVariableToList(ByVal outvar As OutputVariable)
    End Sub

    Public Sub ResizeForm(ByVal newSize As Size)
        Me.Size = newSize
        ResizeGrid()
    End Sub

    Protected Overridable Sub ResizeGrid()
        Grid.SetGridWidth(OutputListGrid, MaxGridWidth)
        Grid.SetGridHeight(OutputListGrid, m_GridData, MaxGridHeight)
    End Sub

    Protected Overridable Sub ResizeGridHeight()
        Grid.SetGridHeight(OutputListGrid, m_GridData, MaxGridHeight)
    End Sub

    ''' <summary>
    ''' Copies the include check boxes to the responses; True when one changed.
    ''' </summary>
    Public Function UpdateIncludes() As Boolean
        Dim changed As Boolean = False
        Try
            ' The loop reads the table rather than the grid, which is where SelectAll, ClearAll
            ' and check-box edits land. Going through the Included setter marks changed responses
            ' as Modified. An exception ends the loop early and returns the changes made so far.
            For Each row As DataRow In m_GridData.Rows
                Dim outvar As OutputVariable = CType(row(TagColumn), OutputVariable)
                Dim included As Boolean = Convert.ToBoolean(row(IncludeColumn))
                If outvar.Included <> included Then
                    outvar.Included = included
                    changed = True
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
        Return changed
    End Function

    Public Sub SelectOutputVariable(ByVal outvar As OutputVariable)
        Try
            If OutputListGrid.DataSource Is Nothing Then Exit Sub
            OutputListGrid.SelectedRows.Clear()
            For rowNum As Integer = 0 To m_GridData.Rows.Count - 1
                ' The match is by object identity, not by name, so two responses with equal names
                ' are told apart.
                If OutputListGrid.Columns(TagColumn).CellValue(rowNum) Is outvar Then
                    OutputListGrid.SelectedRows.Add(rowNum)
                    GridSelectChange()
                    Exit For
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub Print()
        Try
            ' The cast requires the MDI parent to be an ExplorerForm; if it is not, the exception
            ' is shown by the handler below.
            Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
            Grid.PrintGrid(OutputListGrid, theMgr.CurrentFile)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overridable Sub InitForm()
    End Sub

    Protected Overridable Sub SetGridProperties()
        Try
            ' Column objects exist only after DataSource is bound, which is why Load calls this
            ' method after the binding.
            OutputListGrid.Columns(IncludeColumn).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
            OutputListGrid.Columns(NameColumn).SortDirection = C1.Win.C1TrueDBGrid.SortDirEnum.Ascending
            OutputListGrid.Splits(0).DisplayColumns(TagColumn).Visible = False
            For i As Integer = 0 To OutputListGrid.Columns.Count - 1
                ' With FetchStyle on, the grid raises FetchCellStyle for each cell, and the
                ' handler forwards it to the overridable CellStyle.
                OutputListGrid.Splits(0).DisplayColumns(i).FetchStyle = True
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Protected Overridable Sub GridSelectChange()
    End Sub

    Protected Overridable Sub CellStyle(ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
    End Sub

    Protected Overridable Sub AddArrayElement()
    End Sub

#End Region

#Region " Event Procedures "

    Private Sub OutputVariableListForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitForm()
        Try
            For Each outvar As OutputVariable In m_Outputs
                If ShowOutput(outvar) Then
                    Dim row As DataRow = m_GridData.NewRow()
                    FillRow(row, outvar)
                    m_GridData.Rows.Add(row)
                End If
            Next
            ' The rows are added to the table first; the grid is then bound and its columns
            ' styled.
            OutputListGrid.DataSource = m_GridData
            SetGridProperties()
            Grid.ColumnAutoSize(OutputListGrid)
            ' The first row is selected so that GridSelectChange has a current response whenever
            ' the list is not empty.
            If m_GridData.Rows.Count > 0 Then
                OutputListGrid.SelectedRows.Add(0)
                GridSelectChange()
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
        ' This is outside the Try, so the form is sized to the parent's child area even if filling
        ' the grid failed.
        Dim theMgr As ExplorerForm = CType(MdiParent, ExplorerForm)
        ResizeForm(theMgr.ChildSize)
    End Sub

    Private Sub SelectAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllBtn.Click
        For Each row As DataRow In m_GridData.Rows
            ' Only the table changes here; the responses themselves change when UpdateIncludes is
            ' called.
            row(IncludeColumn) = True
        Next
    End Sub

    Private Sub ClearAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllBtn.Click
        For Each row As DataRow In m_GridData.Rows
            row(IncludeColumn) = False
        Next
    End Sub

    Private Sub BtnAddArray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddArray.Click
        AddArrayElement()
    End Sub

    Private Sub OutputListGrid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles OutputListGrid.BeforeColEdit
        ' Every column except the include check box is read-only to the user.
        If e.ColIndex <> IncludeColumn Then e.Cancel = True
    End Sub

    Private Sub OutputListGrid_ColResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColResizeEventArgs) Handles OutputListGrid.ColResize
        ' After a column is resized, the height is recomputed from the table and the space left
        ' above the panel.
        ResizeGridHeight()
    End Sub

    Private Sub OutputListGrid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles OutputListGrid.FetchCellStyle
        CellStyle(e)
    End Sub

    Private Sub OutputListGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles OutputListGrid.MouseUp
        ' A negative row means the pointer is not over a data row, for example over the header, so
        ' the click is ignored.
        Dim row As Integer = OutputListGrid.RowContaining(e.Y)
        If row < 0 Then Exit Sub
        OutputListGrid.SelectedRows.Clear()
        OutputListGrid.SelectedRows.Add(row)
        GridSelectChange()
    End Sub

#End Region

End Class
