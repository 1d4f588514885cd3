Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Linq

' Jobs of the explorer window, run through its menus on a new study of the stand-in's model.
Public Class ExplorerTests

    ' The explorer's config file goes to the local application data folder, here a folder of the test.
    Private Shared ReadOnly s_data As String = Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N"))

    ' File > New: the study of the open model, in the explorer's tree.
    Private Shared Function NewStudy() As StudyExplorer
        ' Set before the explorer is created, so the study's settings folder is the test's own
        ' folder from the first read onward; Close and the exit tests delete it again.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", s_data)
        Dim explorer As New StudyExplorer()
        ' Any window that Show or File > New opens would be answered No, but Assert.Empty requires
        ' that none opens at all, so a prompt fails the test instead of hanging it.
        Assert.Empty(Answering(DialogResult.No, Sub()
                                                    explorer.Show()
                                                    explorer.MenuItem("File", "New").PerformClick()
                                                End Sub))
        ' Callers treat explorer.ActiveMdiChild as the controls list that New leaves open.
        Return explorer
    End Function

    Private Shared Sub Close(ByVal explorer As StudyExplorer)
        ' Closing may prompt to save; No discards the study. The captions are ignored here, so a
        ' prompt at close never fails a test.
        Answering(DialogResult.No, Sub() explorer.Close())
        ' s_data is shared by every test of the class, so it is removed after each one and the
        ' next test starts without a saved config.
        If Directory.Exists(s_data) Then Directory.Delete(s_data, True)
    End Sub

    <Fact>
    Public Sub EditMenuCutsCopiesAndPastesAGridCell()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            ' The constraint is created on the problem directly and then handed to the list form,
            ' so the grid gets exactly one row to edit.
            Dim con As Constraint = explorer.Problem.AddConstraint()
            con.Expression = "[Teller] <= 2"
            explorer.MenuItem("View", "Constraints").PerformClick()
            Dim list As Form = explorer.ActiveMdiChild
            Assert.IsType(Of ConstraintListForm)(list)
            CType(list, ConstraintListForm).AddConstraintToList(con)
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = StudyExplorer.GridOf(list)
            list.ActiveControl = grid
            ' col stays -1 if no column shows the expression; when several do, the loop keeps the
            ' last one.
            Dim col As Integer = -1
            For c As Integer = 0 To grid.Columns.Count - 1
                If grid.Columns(c).CellText(0) = con.Expression Then col = c
            Next
            ' Selecting row 0 of that column makes it the cell the Edit menu commands act on.
            grid.Row = 0
            grid.Col = col
            ' Each step is checked inside the action: Copy puts the expression on the clipboard,
            ' Cut empties the cell, and Paste runs last. Any error box they raise would be
            ' answered OK and then fail Assert.Empty.
            Assert.Empty(Answering(DialogResult.OK, Sub()
                                                        explorer.MenuItem("Edit", "Copy").PerformClick()
                                                        Assert.Equal("[Teller] <= 2", Clipboard.GetText())
                                                        explorer.MenuItem("Edit", "Cut").PerformClick()
                                                        Assert.Equal("", grid.Columns(col).CellText(0))
                                                        explorer.MenuItem("Edit", "Paste").PerformClick()
                                                    End Sub))
            ' Checked after Answering returns, so the pasted text has already reached the grid.
            Assert.Equal("[Teller] <= 2", grid.Columns(col).CellText(0))
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub AddArrayAddsTheChosenElement()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            ' In the controls list the array's row is clicked, then Add Array, and the element
            ' dialog (row 1) is answered with OK.
            Dim list As Form = explorer.ActiveMdiChild
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = StudyExplorer.GridOf(list)
            ' The last column of the grid holds each row's DecisionVariable, so rows are searched
            ' by that object's name rather than by displayed text.
            Dim row As Integer = 0
            While CType(grid.Columns(grid.Columns.Count - 1).CellValue(row), DecisionVariable).Name <> "Service Mean[1..2]"
                row += 1
            End While
            ' Clicking column 2 selects the array's row before Add Array runs.
            StudyExplorer.ClickCell(grid, row, 2)
            Dim addArray As Button = CType(list.Controls.Find("BtnAddArray", True).Single(), Button)
            ' Assert.Single requires exactly one modal window, the element dialog, which OK
            ' accepts.
            Assert.Single(Answering(DialogResult.OK, Sub() addArray.PerformClick()))
            ' After OK, element [1] exists as an array element, while the whole-array variable
            ' keeps its ARRAY type.
            Assert.Equal(SimulationVariable.ArenaVarElementType.ARRAYELEMENT, explorer.Problem.FindVariableByName("Service Mean[1]").SimulationVar.ArrayType)
            Assert.Equal(SimulationVariable.ArenaVarElementType.ARRAY, explorer.Problem.FindVariableByName("Service Mean[1..2]").SimulationVar.ArrayType)
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub NewStudyListsItsResponsesInTheTree()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            ' Each response of the model is a node of the tree, under its category and data type.
            Dim tree As TreeView = explorer.Controls.OfType(Of Panel)().SelectMany(Function(p) p.Controls.OfType(Of TreeView)()).Single()
            Dim labels As New List(Of String)
            ' A depth-first walk with an explicit stack collects the text of every node at any
            ' depth, so a response may sit under any number of category levels.
            Dim nodes As New Stack(Of TreeNode)(tree.Nodes.Cast(Of TreeNode)())
            While nodes.Count > 0
                Dim node As TreeNode = nodes.Pop()
                labels.Add(node.Text)
                For Each child As TreeNode In node.Nodes
                    nodes.Push(child)
                Next
            End While
            ' Each output's NodeLabel only has to appear somewhere in the tree, not under a
            ' particular parent.
            For Each o As OutputVariable In explorer.Problem.OutputVars
                Assert.Contains(o.NodeLabel, labels)
            Next
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub SuggestedSolutionOfANewStudyHasTheIncludedControls()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            ' The controls ticked in the controls list, then Suggested Solutions, Add, a name and OK.
            Dim controls As DataTable = CType(StudyExplorer.GridOf(explorer.ActiveMdiChild).DataSource, DataTable)
            For Each row As DataRow In controls.Rows
                ' Column 0 is the Include tick; only variables whose AllowInclude is set get
                ' ticked.
                If CType(row(controls.Columns.Count - 1), DecisionVariable).AllowInclude Then row(0) = True
            Next
            Assert.Empty(Answering(DialogResult.OK, Sub()
                                                        explorer.MenuItem("View", "Suggested Solutions").PerformClick()
                                                        explorer.ActiveMdiChild.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Add").PerformClick()
                                                        ' The editor opened by Add is found as the single
                                                        ' SolutionEditorForm among the MDI children.
                                                        Dim editor As Form = explorer.MdiChildren.OfType(Of SolutionEditorForm)().Single()
                                                        editor.Controls.OfType(Of TextBox)().Single().Text = "S1"
                                                        editor.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                                                    End Sub))
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = StudyExplorer.GridOf(explorer.MdiChildren.OfType(Of SuggestedSolutionsForm)().Single())
            Dim list As DataTable = CType(grid.DataSource, DataTable)
            ' Adding one named solution gives exactly one row, whose Teller column holds Teller's
            ' suggested value.
            Assert.Equal(1, list.Rows.Count)
            Assert.Equal(explorer.Problem.FindVariableByName("Teller").SuggestedValue, list.Rows(0)("Teller"))
            ' Each included control shows as a column of the list.
            For Each var As DecisionVariable In explorer.Problem.DecisionVars
                ' Columns are looked up by variable name, and the name is passed as the failure
                ' message.
                If var.Included Then Assert.True(CType(grid, DataGridView).Columns(var.Name).Visible, var.Name)
            Next
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub PrintShowsThePreviewOfTheGrid()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            ' Answering OK closes the preview and any other box it opens, and returns the captions
            ' of all of them.
            Dim windows As List(Of String) = Answering(DialogResult.OK, Sub() explorer.MenuItem("File", "Print...").PerformClick())
            ' The preview of the controls list, titled with the study's name (on a machine without a
            ' printer, Mono also says that none is installed).
            Assert.Contains(explorer.CurrentFile, windows)
        Finally
            Close(explorer)
        End Try
    End Sub

    ' A short run of the study through Run > Start Optimization: Total Cost minimized over the discrete controls.
    Private Shared Function StartRun(ByVal explorer As StudyExplorer, ByVal constraint As String) As ProblemDefinition
        Dim problem As ProblemDefinition = explorer.Problem
        ' The controls are ticked in the Include column of the controls list, the editor shown after New.
        Dim controls As DataTable = CType(StudyExplorer.GridOf(explorer.ActiveMdiChild).DataSource, DataTable)
        For Each row As DataRow In controls.Rows
            For Each cell As Object In row.ItemArray
                ' A row is ticked when any of its cells holds a discrete variable, whatever column
                ' that object sits in.
                If TypeOf cell Is DecisionVariable AndAlso CType(cell, DecisionVariable).Type = DecisionVariable.VariableType.VARDISCRETE Then row(0) = True
            Next
        Next
        For Each o As OutputVariable In problem.OutputVars
            o.Included = True
        Next
        ' One active objective minimizes [Total Cost] (Maximize is False).
        Dim obj As Objective = problem.AddObjective()
        obj.Expression = "[Total Cost]"
        obj.Maximize = False
        obj.Active = True
        Dim con As Constraint = problem.AddConstraint()
        ' The bound comes from the caller: a single value such as "<= 30", or a range such as
        ' "5..30" in the frontier test.
        con.Expression = constraint
        con.Included = True
        ' The run stops after a fixed 10 iterations, with AutoStop off, so its length doesn't
        ' depend on convergence.
        problem.Options.IterationCountStop = True
        problem.Options.AutoStop = False
        problem.Options.NumIterations = 10
        problem.Options.ErrorControl = Options.ErrorControlType.NONE
        ' Each run logs to its own temp file, which the calling test deletes.
        problem.Options.SolutionLogFilePath = Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N") & ".txt")
        ' Callers read the result forms as soon as this returns, and Assert.Empty requires that no
        ' box appeared during the run.
        Assert.Empty(Answering(DialogResult.OK, Sub() explorer.MenuItem("Run", "Start Optimization").PerformClick()))
        Return problem
    End Function

    <Fact>
    Public Sub ExportButtonWritesTheBestSolutions()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            Dim problem As ProblemDefinition = StartRun(explorer, "[Customer.WaitTime] <= 30")
            Dim best As PostOptimizationForm = explorer.MdiChildren.OfType(Of PostOptimizationForm)().Single()
            best.Show()
            best.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Export").PerformClick()
            ' best.xls in the working folder: the header, then the grid's rows, best first.
            Dim rows As DataTable = CType(StudyExplorer.GridOf(best).DataSource, DataTable)
            ' best.xls is a relative path, so it is read from the working folder and parsed as XML
            ' in the spreadsheet namespace.
            Dim sheet As XElement = XElement.Load("best.xls")
            Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
            ' Each Row becomes an array of its Cell values, in document order.
            Dim written As List(Of String()) = sheet.Descendants(ss + "Row").Select(Function(r) r.Elements(ss + "Cell").Select(Function(c) c.Value).ToArray()).ToList()
            Assert.True(rows.Rows.Count >= 2, "best solutions: " & rows.Rows.Count)
            ' One header row plus one row per grid row, e.g. 3 best solutions give 4 written rows.
            Assert.Equal(rows.Rows.Count + 1, written.Count)
            Assert.Equal("Rank", written(0)(0))
            For r As Integer = 0 To rows.Rows.Count - 1
                ' Values are compared as invariant-culture strings, so 12.5 is expected as "12.5"
                ' even in a culture that writes "12,5".
                Assert.Equal(rows.Rows(r).ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)).ToArray(), written(r + 1))
            Next
            File.Delete("best.xls")
            File.Delete(problem.Options.SolutionLogFilePath)
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub CopyButtonCopiesACellOfTheBestSolutions()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            Dim problem As ProblemDefinition = StartRun(explorer, "[Customer.WaitTime] <= 30")
            ' A cell of the best solutions is clicked, then the toolbar's Copy button.
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = StudyExplorer.GridOf(explorer.MdiChildren.OfType(Of PostOptimizationForm)().Single())
            ' Row 1, column 2 is selected first, so Copy has a cell to copy.
            StudyExplorer.ClickCell(grid, 1, 2)
            Dim bar As ToolBar = explorer.Controls.OfType(Of ToolBar)().Single()
            ' The toolbar Copy button is found by its text; its Rectangle gives a click point 5
            ' pixels inside its top-left corner.
            Dim copy As System.Drawing.Rectangle = bar.Buttons.Cast(Of ToolBarButton)().Single(Function(b) b.Text = "Copy").Rectangle
            Assert.Empty(Answering(DialogResult.OK, Sub() StudyExplorer.Click(bar, copy.X + 5, copy.Y + 5)))
            ' The clipboard must hold the cell's displayed text.
            Assert.Equal(grid.Columns(2).CellText(1), Clipboard.GetText())
            File.Delete(problem.Options.SolutionLogFilePath)
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub EfficientFrontierOfAVaryingBound()
        Dim explorer As StudyExplorer = NewStudy()
        Try
            Dim problem As ProblemDefinition = StartRun(explorer, "[Customer.WaitTime] <= 5..30")
            ' The range bound makes the run keep a varying-bounds constraint and open a frontier
            ' form.
            Assert.NotNull(problem.VaryingBoundsConstraint)
            Assert.NotNull(explorer.Frontier)
            Dim points As DataTable = CType(StudyExplorer.GridOf(explorer.Frontier).DataSource, DataTable)
            ' The frontier must have at least two points, one row each, and the count is shown if
            ' it fails.
            Assert.True(points.Rows.Count >= 2, "frontier points: " & points.Rows.Count)
            File.Delete(problem.Options.SolutionLogFilePath)
        Finally
            Close(explorer)
        End Try
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveAndRestoresTheModelsRunSettings()
        ' The model is held as a late-bound Object, so its properties are resolved at run time.
        Dim model As Object = CType(GetObject("", "Arena.Application"), Arena.Application).ActiveModel
        ' Full screen is switched on before New so the test can see the explorer turn it off.
        model.RunInFullScreenMode = True
        Dim explorer As StudyExplorer = NewStudy()
        ' While the study is open, the model runs with full screen off and quiet mode on.
        Assert.False(model.RunInFullScreenMode)
        Assert.True(model.QuietMode)
        explorer.Problem.FindVariableByName("Teller").Included = True
        explorer.Width = 900
        ' The Include tick makes Close ask to save, and that must be the only prompt. No skips
        ' saving the study, while the run settings are still restored and the window size is still
        ' written.
        Dim prompts As List(Of String) = Answering(DialogResult.No, Sub() explorer.Close())
        Assert.Equal(1, prompts.Count)
        Assert.True(model.RunInFullScreenMode)
        Assert.False(model.QuietMode)
        Dim settings As New ConfigSettings()
        OptFile.ReadConfigFile(settings)
        ' The config file under s_data holds the width set above.
        Assert.Equal(900, settings.WindowBounds.Width)
        ' The model is returned to non-full-screen, and the folder is deleted here because this
        ' test doesn't call Close.
        model.RunInFullScreenMode = False
        Directory.Delete(s_data, True)
    End Sub

    <Fact>
    Public Sub IncludeTickBeforeExitAsksToSave()
        Dim explorer As StudyExplorer = NewStudy()
        ' The new study saved under a file name (File > Save), so that only the tick changes it.
        explorer.CurrentFile = Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N") & ".opt")
        ' Saving under a fresh temp name must raise no box, so the study starts out unchanged.
        Assert.Empty(Answering(DialogResult.OK, Sub() explorer.MenuItem("File", "Save").PerformClick()))
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = StudyExplorer.GridOf(explorer.ActiveMdiChild)
        ' The row 1 variable is taken before its column 0 (Include) cell is clicked.
        Dim ticked As DecisionVariable = CType(grid.Columns(grid.Columns.Count - 1).CellValue(1), DecisionVariable)
        StudyExplorer.ClickCell(grid, 1, 0)
        Dim prompts As List(Of String) = Answering(DialogResult.No, Sub() explorer.MenuItem("File", "Exit").PerformClick())
        ' Exactly one prompt appears and is answered No; the tick stays on the variable in memory
        ' even though nothing is saved.
        Assert.Equal(1, prompts.Count)
        Assert.True(ticked.Included)
        File.Delete(explorer.CurrentFile)
        Directory.Delete(s_data, True)
    End Sub

End Class
