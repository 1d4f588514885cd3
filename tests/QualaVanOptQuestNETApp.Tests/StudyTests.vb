Imports com.qualavan.optquest

' Jobs of the optimization front end, through its own classes as the explorer joins them, on the
' stand-ins of the simulation program (stubs/ArenaApplication) and the engine (stubs/OptQuest).
Public Class StudyTests

    ' A new study of the open model, as ExplorerForm.NewOptFile makes it.
    Private Shared Function NewStudy(ByRef simIF As SimulationIF) As ProblemDefinition
        ' The SimulationIF is handed back ByRef so that each test can Dispose it at the end.
        ' Connect, Init and LoadModelData run in this order, and only after them does the problem
        ' hold the model's name, controls and responses that the tests below read.
        Dim problem As New ProblemDefinition()
        simIF = New SimulationIF(problem)
        simIF.Connect()
        simIF.Init()
        simIF.LoadModelData()
        Return problem
    End Function

    ''' <summary>
    ''' Compares against SimulationOutput.DisplayName rather than Name and returns the first match.
    ''' It returns Nothing when no response has that name, so a chained ".Included = True" on a
    ''' missing name ends in a NullReferenceException.
    ''' </summary>
    Private Shared Function Output(ByVal problem As ProblemDefinition, ByVal name As String) As OutputVariable
        For Each o As OutputVariable In problem.OutputVars
            If o.SimulationOutput.DisplayName = name Then Return o
        Next
        Return Nothing
    End Function

    ' A study that includes both resources and minimizes the total cost with a wait constraint.
    Private Shared Function CostStudy(ByRef simIF As SimulationIF, ByVal iterations As Integer) As ProblemDefinition
        ' Builds on NewStudy, so every test that uses this helper also owns a connected
        ' SimulationIF that it must dispose.
        Dim problem As ProblemDefinition = NewStudy(simIF)
        ' FindVariableByName is assumed to find both controls; a Nothing here would fail the test
        ' at this point.
        problem.FindVariableByName("Teller").Included = True
        problem.FindVariableByName("Loan Officer").Included = True
        Output(problem, "Total Cost").Included = True
        Output(problem, "Customer.WaitTime").Included = True
        ' Expressions refer to responses and controls by their name in square brackets;
        ' ObjectivesAreChecked shows that a misspelled bracketed name is rejected.
        Dim obj As Objective = problem.AddObjective()
        obj.Expression = "[Total Cost]"
        obj.Maximize = False
        obj.Active = True
        Dim con As Constraint = problem.AddConstraint()
        con.Expression = "[Customer.WaitTime] <= 30"
        con.Included = True
        ' Only the iteration count is left as a stop rule, so the run length comes from the
        ' iterations argument alone.
        problem.Options.IterationCountStop = True
        problem.Options.AutoStop = False
        problem.Options.ManualStop = False
        problem.Options.NumIterations = iterations
        problem.Options.ErrorControl = Options.ErrorControlType.NONE
        ' A GUID in "N" format gives a new file name for each call, so tests never write to one
        ' another's solution log.
        problem.Options.SolutionLogFilePath = Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N") & ".txt")
        Return problem
    End Function

    <Fact>
    Public Sub ConnectFindsTheSimulationProgramInDemoMode()
        ' Connect is called on a bare problem with no Init or LoadModelData step; the demo flag is
        ' already known at this point.
        Dim simIF As New SimulationIF(New ProblemDefinition())
        simIF.Connect()
        Assert.True(simIF.DemoVersion)
    End Sub

    <Fact>
    Public Sub NewStudyHasTheModelsControlsAndResponses()
        Dim simIF As SimulationIF = Nothing
        Dim problem As ProblemDefinition = NewStudy(simIF)
        Assert.Equal("Bank.doe", problem.ModelName)
        Dim teller As DecisionVariable = problem.FindVariableByName("Teller")
        Assert.Equal(DecisionVariable.VariableType.VARDISCRETE, teller.Type)
        Assert.Equal(1.0, teller.LowerBound)
        Assert.Equal(3.0, teller.UpperBound)
        Assert.False(teller.Included)
        Dim arrival As DecisionVariable = problem.FindVariableByName("Arrival Mean")
        Assert.Equal(DecisionVariable.VariableType.VARCONTINUOUS, arrival.Type)
        ' The overload with a precision of 6 compares the doubles after rounding to six decimal
        ' places, so 1.8 is matched despite binary rounding.
        Assert.Equal(1.8, arrival.LowerBound, 6)
        Assert.NotNull(Output(problem, "Total Cost"))
        Assert.NotNull(Output(problem, "Customers Served"))
        simIF.Dispose()
    End Sub

    <Fact>
    Public Sub StudyFileRoundTripAndLegacyTextFile()
        Dim simIF As SimulationIF = Nothing
        ' Five iterations are set here so that the round trip can show NumIterations surviving as
        ' 5.
        Dim problem As ProblemDefinition = CostStudy(simIF, 5)
        Dim file As String = Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N") & ".opt")
        ' Writing is expected to produce the XML format, which IsXMLFormat must then recognise.
        OptFile.WriteOptFile(file, problem)
        Assert.True(OptFile.IsXMLFormat(file))
        Dim read As New ProblemDefinition()
        ' The study is read into a fresh ProblemDefinition that is not linked to any SimulationIF,
        ' so only what the file holds is compared.
        OptFile.ReadOptFile(file, read)
        Assert.Equal(problem.DecisionVars.Count, read.DecisionVars.Count)
        Assert.True(read.FindVariableByName("Teller").Included)
        Assert.Equal("[Total Cost]", read.Objectives(0).Expression)
        Assert.Equal(5, read.Options.NumIterations)

        Dim legacy As String = Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N") & ".opt")
        ' The text file gives a header, a count of 2, two variable lines and then objective lines.
        ' The asserts check that "Discrete" maps to VARDISCRETE, that 3 becomes the first
        ' variable's upper bound, and that the Total Cost output becomes the bracketed objective
        ' expression.
        System.IO.File.WriteAllLines(legacy, New String() {"Arena Model Optimization", "2",
            "Teller, Resource, 1, 2, 3, Discrete (1)", "Arrival Mean, Variable, 1.5, 2, 2.5, Continuous",
            "0", "Minimize", "1", "Total Cost, Output  Output, 0"})
        Assert.False(OptFile.IsXMLFormat(legacy))
        Dim old As New ProblemDefinition()
        ' "Call" is needed because a Visual Basic statement cannot begin with a New expression.
        Call New VB6File().ReadVB6File(legacy, old)
        Assert.True(old.VB6OptFile)
        Assert.Equal(2, old.DecisionVars.Count)
        Assert.Equal(DecisionVariable.VariableType.VARDISCRETE, old.DecisionVars(0).Type)
        Assert.Equal(3.0, old.DecisionVars(0).UpperBound)
        Assert.Equal("[Total Cost]", old.Objectives(0).Expression)
        simIF.Dispose()
    End Sub

    <Fact>
    Public Sub ConstraintsAreChecked()
        Dim simIF As SimulationIF = Nothing
        Dim problem As ProblemDefinition = CostStudy(simIF, 5)
        Dim con As Constraint = problem.AddConstraint()
        con.Expression = "[Teller] + [Loan Officer] <= 4"
        ' ValidateConstraint sets both ValidExpression and LinearExpression on the constraint that
        ' is passed in.
        problem.ValidateConstraint(con)
        Assert.True(con.ValidExpression)
        Assert.True(con.LinearExpression)

        ' A product of two controls keeps the expression valid but makes it non-linear.
        con.Expression = "[Teller] * [Loan Officer] <= 4"
        problem.ValidateConstraint(con)
        Assert.False(con.LinearExpression)

        ' The four cases are: no comparison, a missing right-hand side, an unknown name, and an
        ' unbalanced parenthesis. The constraint was valid before the loop, so each pass shows
        ' that a failed check also clears ValidExpression.
        For Each bad As String In New String() {"[Teller] + 1", "[Teller] <= ", "[Tellers] <= 2", "sqrt([Teller] <= 2"}
            con.Expression = bad
            ' Assert.Throws takes an Action, so the call is wrapped in a Sub lambda.
            Assert.Throws(Of COptQuestException)(Sub() problem.ValidateConstraint(con))
            Assert.False(con.ValidExpression)
        Next
        simIF.Dispose()
    End Sub

    <Fact>
    Public Sub ObjectivesAreChecked()
        Dim simIF As SimulationIF = Nothing
        Dim problem As ProblemDefinition = CostStudy(simIF, 5)
        Dim obj As Objective = problem.Objectives(0)
        problem.ValidateObjective(obj)
        Assert.True(obj.ValidExpression)
        Assert.True(obj.LinearExpression)
        ' Dividing one response by another leaves the expression valid but makes it non-linear.
        obj.Expression = "[Total Cost] / [Customer.WaitTime]"
        problem.ValidateObjective(obj)
        Assert.False(obj.LinearExpression)
        obj.Expression = "[Total Costs]"
        Assert.Throws(Of COptQuestException)(Sub() problem.ValidateObjective(obj))
        Assert.False(obj.ValidExpression)
        simIF.Dispose()
    End Sub

    <Fact>
    Public Sub BoundsAreCheckedPerVariableType()
        Dim simIF As SimulationIF = Nothing
        Dim problem As ProblemDefinition = CostStudy(simIF, 5)
        Dim teller As DecisionVariable = problem.FindVariableByName("Teller")
        ' ValidateObjective also checks the controls. A step size of 0 makes it throw even though
        ' the expression itself is unchanged.
        teller.DiscreteStepSize = 0
        Assert.Throws(Of COptQuestException)(Sub() problem.ValidateObjective(problem.Objectives(0)))
        teller.DiscreteStepSize = 1
        ' A lower bound of 4 lies above the upper bound of 3, so the same check throws.
        teller.LowerBound = 4
        Assert.Throws(Of COptQuestException)(Sub() problem.ValidateObjective(problem.Objectives(0)))
        teller.LowerBound = 1
        problem.ValidateObjective(problem.Objectives(0))
        Assert.True(problem.Objectives(0).ValidExpression)
        ' A checked solution left outside a bound that was narrowed after it fails the run's check.
        Dim sol As SuggestedSolution = problem.AddSuggestedSolution()
        ' A value at the upper bound (3) passes the solution's own check. Narrowing the bound to 2
        ' afterwards leaves it outside, and the study-wide check catches this.
        sol.SetValue(teller, teller.UpperBound)
        Assert.True(sol.ValidBounds())
        teller.UpperBound = teller.UpperBound - 1
        Assert.False(problem.ValidUserSolutions())
        simIF.Dispose()
    End Sub

    <Fact>
    Public Sub RunWriteBackAndRefine()
        Dim simIF As SimulationIF = Nothing
        ' Nine iterations are allowed but there are only six combinations, so the run ends because
        ' the search has seen every combination, not because it reached the count.
        Dim problem As ProblemDefinition = CostStudy(simIF, 9)
        Dim opt As New Optimization(problem, simIF)
        opt.Setup()
        opt.Run()
        ' Six combinations of 1..3 tellers and 1..2 loan officers: each is run once, the search then
        ' ends with all of them seen, and the best is the cheapest that keeps the wait under 30.
        Assert.Equal(6, opt.GetNumberofCompletedIterations())
        Assert.True(opt.OptimalSolutionFound)
        Dim best As COptQuestSolution = opt.GetBestSolution()
        ' Only feasible solutions are compared, because an infeasible one may cost less than the
        ' best.
        For n As Integer = 2 To 6
            Dim other As COptQuestSolution = opt.GetNthBestSolution(n)
            If other.IsFeasible() Then Assert.True(best.GetObjectiveValue() <= other.GetObjectiveValue())
        Next
        Assert.True(best.IsFeasible())
        ' The log at the path set in CostStudy must already hold the best-solution entry before it
        ' is closed below.
        Assert.Contains("Best solution", System.IO.File.ReadAllText(problem.Options.SolutionLogFilePath))

        ' 2.11: the chosen solution becomes the model's initial value
        Dim teller As DecisionVariable = problem.FindVariableByName("Teller")
        ' Rank 1 is the same solution that GetBestSolution returned.
        opt.WriteNthSolutionToModel(1)
        Dim app As Arena.Application = CType(GetObject("", "Arena.Application"), Arena.Application)
        ' The capacity is read back from the model by the control's symbol number, so the written
        ' value can be compared with the best solution's value for the teller.
        Assert.Equal(best.GetVariableValue(teller.OptQuestVar), app.ActiveModel.SIMAN.InitialResourceCapacityFractional(teller.SimulationVar.SymbolNumber))

        ' 2.12: more replications of the best solution
        Dim before As Integer = best.GetReplication()
        ' With the count set to 1, only the top solution gets the extra replications; the assert
        ' shows that the first argument is the number of replications added.
        opt.ReplicationSolutionCount = 1
        opt.RunMoreReplications(3, 1)
        Assert.Equal(before + 3, best.GetReplication())
        opt.CloseLogFile()
        simIF.Dispose()
        ' Sets the capacity that was written above back to 2 after the interface is disposed.
        app.ActiveModel.SIMAN.InitialResourceCapacityFractional(teller.SimulationVar.SymbolNumber) = 2
    End Sub

    <Fact>
    Public Sub MergeOnOpenAsksAboutAnotherModelAndMissingControls()
        Dim simIF As SimulationIF = Nothing
        Dim problem As ProblemDefinition = NewStudy(simIF)
        ' The study was saved from another model, and one of its included controls is not in this one.
        problem.ModelName = "Old.doe"
        Dim clerk As DecisionVariable = problem.FindVariableByName("Teller")
        clerk.Name = "Clerk"
        clerk.SimulationVar.ControlName = "Clerk"
        clerk.Included = True
        ' So is one of its included responses.
        Dim oldCost As OutputVariable = Output(problem, "Total Cost")
        oldCost.SimulationOutput.ResponseName = "Old Cost"
        oldCost.Name = "Old Cost"
        oldCost.Included = True

        ' Answering No stops the update after the first prompt: LoadFailed is set and the old
        ' model name is kept.
        Dim prompts As List(Of String) = Answering(System.Windows.Forms.DialogResult.No, Sub() simIF.UpdateProblemFromModel())
        Assert.Equal(1, prompts.Count)
        Assert.True(problem.LoadFailed)
        Assert.Equal("Old.doe", problem.ModelName)

        ' The flag is cleared so that the second attempt can show it staying false.
        problem.LoadFailed = False
        prompts = Answering(System.Windows.Forms.DialogResult.Yes, Sub() simIF.UpdateProblemFromModel())
        ' Answering Yes brings a warning and then two errors. After that, the missing control and
        ' the missing response are removed, the model name is taken over, and the entries that are
        ' still there end up not included.
        Assert.Equal(New String() {"Warning", "Error", "Error"}, prompts.ToArray())
        Assert.False(problem.LoadFailed)
        Assert.Equal(simIF.ModelName, problem.ModelName)
        Assert.Null(problem.FindVariableByName("Clerk"))
        Assert.False(problem.FindVariableByName("Teller").Included)
        Assert.Null(Output(problem, "Old Cost"))
        Assert.False(Output(problem, "Total Cost").Included)
        simIF.Dispose()
    End Sub

    <Fact>
    Public Sub OptionsWithNoStopRuleLeftAreNotValid()
        ' Suggested solutions are the only stop rule, but the study has none.
        Dim problem As New ProblemDefinition()
        ' With every other stop rule off, running suggested solutions is the only way to stop, and
        ' a study with no suggested solutions does not pass.
        problem.Options.AutoStop = False
        problem.Options.ManualStop = False
        problem.Options.IterationCountStop = False
        problem.Options.RunSuggestedSolutions = True
        Assert.False(problem.ValidOptions())
        ' The same with options that the options form found wrong (e.g. the log file's folder).
        problem.Options.RunSuggestedSolutions = True
        ' Valid set to False on the options is enough on its own to make ValidOptions fail.
        problem.Options.Valid = False
        Assert.False(problem.ValidOptions())
    End Sub

    <Fact>
    Public Sub UndoRestoresAModifiedControl()
        ' The collection is given a context menu with a single item; this test never uses that
        ' menu.
        Dim stack As New UndoObjectCollection(New System.Windows.Forms.ContextMenu(New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem()}))
        Dim var As New DecisionVariable()
        var.Name = "Teller"
        var.UpperBound = 3
        ' The snapshot is taken at Push time: the later change to 5 does not reach it, so SetEqual
        ' brings back 3.
        stack.Push(var, UndoObject.UndoActionType.UNDOMODIFY)
        var.UpperBound = 5
        ' Data is the live object that was pushed, while Snapshot holds its values from the time
        ' of the push.
        Dim undo As UndoObject = stack.Pop(1)
        Assert.Same(var, undo.Data)
        var.SetEqual(CType(undo.Snapshot, DecisionVariable))
        Assert.Equal(3.0, var.UpperBound)
        ' After the only entry has been popped, Pop returns Nothing.
        Assert.Null(stack.Pop(1))
    End Sub

    <Fact>
    Public Sub ConfigFileKeepsRecentFilesAndWindow()
        ' The configuration goes to the local application data folder, here a folder of the test.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "oqtest-" & Guid.NewGuid().ToString("N")))
        Dim settings As New ConfigSettings()
        settings.RecentFile1 = "b.opt"
        settings.RecentFile2 = "a.opt"
        settings.WindowBounds = New System.Drawing.Rectangle(10, 20, 800, 600)
        ' The write and read go through the folder set above, so the test never touches a real
        ' user's settings.
        OptFile.WriteConfigFile(settings)
        Dim read As New ConfigSettings()
        OptFile.ReadConfigFile(read)
        Assert.Equal("b.opt", read.RecentFile1)
        Assert.Equal("a.opt", read.RecentFile2)
        Assert.Equal(800, read.WindowBounds.Width)
        ' Files are added as a, b, a. Adding a again moves it to the first slot, and b is not
        ' duplicated, so b ends up in the second slot.
        RecentFileClass.Add(read.RecentFile2)
        RecentFileClass.Add(read.RecentFile1)
        RecentFileClass.Add("a.opt")
        Assert.Equal("a.opt", RecentFileClass.RecentFile1)
        Assert.Equal("b.opt", RecentFileClass.RecentFile2)
    End Sub

End Class
