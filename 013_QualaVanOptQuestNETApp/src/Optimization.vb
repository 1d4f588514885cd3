' Wraps the OptQuest engine around a ProblemDefinition. It turns the problem's included decision
' variables, output variables, constraints, active objective and options into engine objects, then
' drives runs against a SimulationIF. Setup must come before Run: Init defines the model and opens
' the logs, then the simulation is initialised. During a run, the Evaluate override pushes each
' candidate's values into the simulation, runs it and reads the outputs back, while MonitorStatus
' logs the result and fires the UI delegates the forms supply. The Check and Validate methods
' build the same engine objects only to test expressions and suggested solutions, then detach them
' again.
Imports com.qualavan.optquest
Imports System.IO
Imports System.Resources

Public Class Optimization
    Inherits COptQuestOptimization
    Public Const INFINITY As Double = 1.0E+300
    Public Const OQINFINITY As Double = 1.0E+25

    ''' <summary>
    ''' Lifecycle stages. Init sets DEFINING, Run sets ENGINITIALIZING, and Evaluate and the
    ''' RunMore/RankAndSelect methods set RUNNING. OptimizeComplete, a failed Setup and the Finally
    ''' blocks set COMPLETE. OptimizationRunning treats only NOSTATE and COMPLETE as idle.
    ''' </summary>
    Public Enum OptState
        OPT_NOSTATE = 0
        OPT_DEFINING = 1
        OPT_ENGINITIALIZING = 2
        OPT_RUNNING = 3
        OPT_COMPLETE = 4
    End Enum

    '---------------------------------------------------------------------------------------
    ' Data Members
    '---------------------------------------------------------------------------------------
    Private _simIF As SimulationIF
    ''' <summary>
    ''' Problem model read by every define and check method. Its variables and constraints also
    ''' receive the engine objects created here, so part of the engine state lives on the problem's
    ''' own items.
    ''' </summary>
    Private _problem As ProblemDefinition
    Private _optState As OptState
    ''' <summary>
    ''' Iteration whose decision values were last pushed into the simulation in
    ''' additional-replication or rank-and-select mode. It starts at -1 and is reset to -1 before
    ''' those runs, so the first call of a run always pushes values.
    ''' </summary>
    Private _lastIteration As Long
    ''' <summary>
    ''' Number of solutions given extra replications; RunMoreReplications overwrites whatever the
    ''' property setter stored.
    ''' </summary>
    Private _numReplicationSolutions As Integer
    ''' <summary>
    ''' Number of solutions sent through rank and select; RunRankAndSelect overwrites whatever the
    ''' property setter stored.
    ''' </summary>
    Private _numRankSelectSolutions As Integer
    ''' <summary>
    ''' Becomes True once additional replications or rank and select has been started, and nothing
    ''' in this class sets it back to False.
    ''' </summary>
    Private _refinedSolutions As Boolean

    ''' <summary>
    ''' Callbacks into the solution form. Every call site checks for Nothing first, so any of them
    ''' may be left unset and that update is simply skipped.
    ''' </summary>
    Private _DisplayStuff As SolutionForm.UpdateDisplay
    Private _UpdateStatus As SolutionForm.UpdateStatus
    Private _UpdateEF As EfficientFrontierForm.UpdateEF
    Private _UpdateEFByIteration As EfficientFrontierForm.UpdateEFByIteration

    ''' <summary>
    ''' MonitorStatus calls these instead of the normal log and display handling while the engine is
    ''' in additional-replications or rank-and-select mode.
    ''' </summary>
    Private _DisplayReplications As AddReplicationsForm.UpdateDisplay
    Private _DisplayRankAndSelect As RankAndSelectForm.UpdateDisplay

    Private _userStoppedOpt As Boolean
    ''' <summary>
    ''' Text solution log opened by Init. It stays Nothing when opening or writing the header fails,
    ''' and each path that writes to it checks for Nothing first or is only reached after such a
    ''' check.
    ''' </summary>
    Private _logWriter As StreamWriter

    ''' <summary>
    ''' Engine termination code captured by OptimizeComplete. The properties below treat 5 and 3 as
    ''' an optimal result and 4 as an automatic stop.
    ''' </summary>
    Private _terminationReason As Long
    Private _terminationText As String

    ''' <summary>
    ''' Created anew by Run and RunMoreIterations to time that run and print a summary into the log.
    ''' </summary>
    Private m_OptSummary As OptSummary

    ''' <summary>
    ''' Counts every Evaluate call since the last Init, including calls made in
    ''' additional-replications and rank-and-select modes.
    ''' </summary>
    Private _totalReplications As Integer

    ' for debugging
    Private Shared _GCCount As Integer

    '---------------------------------------------------------------------------------------
    ' Constructor
    '---------------------------------------------------------------------------------------
    Public Sub New(ByVal theProblem As ProblemDefinition, Optional ByVal simIF As SimulationIF = Nothing)
        ' simIF may be omitted, but Setup, Evaluate and WriteNthSolutionToModel dereference it.
        ' Without it, only the check and validate methods can be used.
        _problem = theProblem
        _simIF = simIF
        _optState = OptState.OPT_NOSTATE
        _lastIteration = -1
        ' The license is set in the constructor, so it is in place before any variable, constraint
        ' or objective is handed to the engine.
        SetLicenseID(SimulationIF.OptQuestLicense)
        _DisplayStuff = Nothing
        _UpdateStatus = Nothing
        _DisplayReplications = Nothing
        _DisplayRankAndSelect = Nothing

        _userStoppedOpt = False
        _refinedSolutions = False
        _logWriter = Nothing

        m_OptSummary = Nothing

        ' This counter is Shared, so constructing any Optimization resets the count seen by every
        ' instance.
        _GCCount = 0
    End Sub

    '---------------------------------------------------------------------------------------
    ' Public Methods
    '---------------------------------------------------------------------------------------
    Public ReadOnly Property OptimizationRunning() As Boolean
        Get
            ' DEFINING, ENGINITIALIZING and RUNNING all count as running. For example, after Setup
            ' but before Run the state is DEFINING, so this returns True.
            If (_optState = OptState.OPT_NOSTATE Or _
                _optState = OptState.OPT_COMPLETE) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' The setter writes the state directly and bypasses the transitions the run methods perform.
    ''' </summary>
    Public Property OptimizationState() As OptState
        Get
            Return _optState
        End Get
        Set(ByVal Value As OptState)
            _optState = Value
        End Set
    End Property
    Public ReadOnly Property RefinedSolutions() As Boolean
        Get
            Return _refinedSolutions
        End Get
    End Property
    Public ReadOnly Property Optimized() As Boolean
        Get
            Dim temp As Integer
            ' The result is True only when no run is active and the engine reports more than -1
            ' completed iterations; temp merely carries the outcome of that test.
            If (OptimizationRunning = True OrElse GetNumberofCompletedIterations() <= -1) Then
                temp = 0
            Else
                temp = 1
            End If
            If (temp <> 0) Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Property UserStoppedOpt() As Boolean
        Get
            Return _userStoppedOpt
        End Get
        Set(ByVal value As Boolean)
            _userStoppedOpt = value
            ' Setting True also asks the engine to stop. Setting False only clears the flag and
            ' restarts nothing.
            If value Then StopOptimization()
        End Set
    End Property

    Public ReadOnly Property TerminationText() As String
        Get
            Return _terminationText
        End Get
    End Property

    ''' <summary>
    ''' Resource base name used by every ResourceManager built here. It is Overridable, so a
    ''' subclass can supply its own string table for the simulation-error and termination messages.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.OptimizationStrings"
        End Get
    End Property

    ''' <summary>
    ''' These delegate properties let the forms install or clear their callbacks at any time; the
    ''' next call site that checks the field picks up the change.
    ''' </summary>
    Public Property DisplaySubroutine() As SolutionForm.UpdateDisplay
        Get
            Return _DisplayStuff
        End Get
        Set(ByVal Value As SolutionForm.UpdateDisplay)
            _DisplayStuff = Value
        End Set
    End Property
    Public Property StatusSubroutine() As SolutionForm.UpdateStatus
        Get
            Return _UpdateStatus
        End Get
        Set(ByVal Value As SolutionForm.UpdateStatus)
            _UpdateStatus = Value
        End Set
    End Property
    Public Property UpdateEF() As EfficientFrontierForm.UpdateEF
        Get
            Return _UpdateEF
        End Get
        Set(ByVal Value As EfficientFrontierForm.UpdateEF)
            _UpdateEF = Value
        End Set
    End Property
    Public Property UpdateEFByIteration() As EfficientFrontierForm.UpdateEFByIteration
        Get
            Return _UpdateEFByIteration
        End Get
        Set(ByVal Value As EfficientFrontierForm.UpdateEFByIteration)
            _UpdateEFByIteration = Value
        End Set
    End Property
    Public Property ReplicationDisplaySubroutine() As AddReplicationsForm.UpdateDisplay
        Get
            Return _DisplayReplications
        End Get
        Set(ByVal Value As AddReplicationsForm.UpdateDisplay)
            _DisplayReplications = Value
        End Set
    End Property
    Public Property RankAndSelectDisplaySubroutine() As RankAndSelectForm.UpdateDisplay
        Get
            Return _DisplayRankAndSelect
        End Get
        Set(ByVal Value As RankAndSelectForm.UpdateDisplay)
            _DisplayRankAndSelect = Value
        End Set
    End Property
    Public ReadOnly Property OptimalSolutionFound() As Boolean
        Get
            ' Returns False while the state is not COMPLETE, even if _terminationReason still
            ' holds a code from an earlier run.
            If (_optState <> OptState.OPT_COMPLETE) Then Return False

            Dim temp As Integer
            ' After completion, either code 5 or code 3 counts as an optimal result.
            If (_terminationReason = 5 _
            OrElse _terminationReason = 3) Then
                temp = 1
            Else
                temp = 0
            End If
            If (temp <> 0) Then
                Return True
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property OptimizationAutoStopped() As Boolean
        Get
            ' Auto-stop is reported only for code 4, and only once the state is COMPLETE.
            If (_optState <> OptState.OPT_COMPLETE) Then Return False

            If (_terminationReason = 4) Then
                Return True
            End If
            Return False
        End Get
    End Property
    Public Property ReplicationSolutionCount() As Integer
        Get
            Return (_numReplicationSolutions)
        End Get
        Set(ByVal Value As Integer)
            _numReplicationSolutions = Value
        End Set
    End Property
    Public Property RankSelectSolutionCount() As Integer
        Get
            Return (_numRankSelectSolutions)
        End Get
        Set(ByVal Value As Integer)
            _numRankSelectSolutions = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the Evaluate counter, so after a run with 10 solutions of 3 replications each it
    ''' returns 30.
    ''' </summary>
    Public ReadOnly Property TotalReplicationsRun() As Integer
        Get
            Return _totalReplications
        End Get
    End Property

    Public Sub CloseLogFile()
        ' Closing flushes any pending lines. The field keeps its reference afterwards.
        If (_logWriter IsNot Nothing) Then
            _logWriter.Close()
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    ' Private Methods
    '---------------------------------------------------------------------------------------
    Private Sub Init()
        Dim curr As Objective
        Dim objective As COptQuestStringObjective
        Dim message As String
        Try
            ' The replication counter is reset and the state moves to DEFINING, and the status
            ' display is told before the definition steps begin.
            _totalReplications = 0
            _optState = OptState.OPT_DEFINING
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
            ' Decision and output variables are added before the suggested solution and
            ' constraints. SuggestSolution looks values up through each variable's OptQuestVar,
            ' and the constraint and objective expressions name these variables.
            DefineVariables(_problem.DecisionVars)
            DefineOutputVariables(_problem.OutputVars)
            SuggestSolution()
            DefineConstraints(_problem.Constraints)
            curr = _problem.ActiveObjective()

            ' A fresh engine objective is built from the active objective's expression and
            ' direction. SetOptions receives it before it is added so the replication confidence
            ' can be set on it.
            objective = New COptQuestStringObjective()
            objective.SetEquation(curr.Expression)
            If (_problem.ActiveObjective.Maximize) Then
                objective.SetMaximize()
            Else
                objective.SetMinimize()
            End If
            Me.SetOptions(objective)
            AddObjective(objective)
            Try
                ' Passing False overwrites any existing log. Any failure while opening the file,
                ' writing the header or starting the CSV log is caught here, and the run then
                ' continues with logging disabled.
                _logWriter = New StreamWriter(_problem.Options.SolutionLogFilePath, False)
                _logWriter.WriteLine(_problem.ModelName)
                _logWriter.WriteLine(DateTime.Now.ToString())
                message = "Objective:  " + _problem.ActiveObjective.Name + ": " + _problem.ActiveObjective.Expression
                _logWriter.WriteLine(message)
                _logWriter.WriteLine("  ")
                _logWriter.Flush()
                ' The CSV solution log sits next to the text log and differs only in its
                ' extension.
                LogSolutions(GetCSVPath(_problem.Options.SolutionLogFilePath))

            Catch ex As System.Exception
                If (_logWriter IsNot Nothing) Then _logWriter.Close()
                _logWriter = Nothing
            End Try
        Catch oqe As COptQuestException
            ' Both catches rethrow, so Setup sees every failure from the definition steps and can
            ' mark the optimization COMPLETE.
            Throw oqe
        Catch e As System.Exception
            Throw e
        End Try
    End Sub

    Private Function GetCSVPath(ByVal fullPath As String) As String
        ' Example: results\log.txt becomes results\log.csv, while results\log has no extension and
        ' gets .csv appended instead. FileInfo throws on malformed paths, and Init's inner catch
        ' absorbs that.
        Dim info As FileInfo = New FileInfo(fullPath)
        Dim ext As String = info.Extension

        If (ext.Length = 0) Then Return fullPath + ".csv"

        Return Path.ChangeExtension(fullPath, ".csv")
    End Function

    ''' <summary>
    ''' Creates one engine variable per included decision variable and stores it on the
    ''' DecisionVariable itself. Later steps (suggested solutions, feasibility checks, logging,
    ''' writing results back) find each variable's value through that stored object.
    ''' </summary>
    Private Sub DefineVariables(ByVal varList As DecisionVariableCollection)
        Dim bError As Boolean = False
        Try
            '----------------------------------------------------------------------
            ' Set up the decision variables
            '----------------------------------------------------------------------
            For Each var As DecisionVariable In varList
                If var.Included Then
                    Select Case (var.Type)
                        Case DecisionVariable.VariableType.VARBINARY
                            var.OptQuestVar = New COptQuestBinaryVariable(var.BracketedName)
                        Case DecisionVariable.VariableType.VARCONTINUOUS
                            var.OptQuestVar = New COptQuestContinuousVariable(var.BracketedName, var.LowerBound, var.UpperBound)
                        Case DecisionVariable.VariableType.VARDESIGN
                            var.OptQuestVar = New COptQuestDesignVariable(var.BracketedName, var.LowerBound, var.UpperBound, var.DiscreteStepSize)
                        Case DecisionVariable.VariableType.VARDISCRETE
                            var.OptQuestVar = New COptQuestDiscreteVariable(var.BracketedName, var.LowerBound, var.UpperBound, var.DiscreteStepSize)
                        Case DecisionVariable.VariableType.VARINTEGER
                            ' CInt rounds the Double bounds to whole numbers using banker's
                            ' rounding; for example, bounds 2.5 and 7.5 become 2 and 8.
                            var.OptQuestVar = New COptQuestIntegerVariable(var.BracketedName, CInt(var.LowerBound), CInt(var.UpperBound))
                        Case DecisionVariable.VariableType.VARPERMUTATION
                            var.OptQuestVar = New COptQuestPermutationVariable(var.BracketedName)
                    End Select
                    MyBase.AddVariable(var.OptQuestVar)
                End If
            Next var
        Catch oqe As COptQuestException
            bError = True
            Throw oqe
        Catch bigE As System.Exception
            bError = True
            OptQuestEx.ShowException(bigE)
        Finally
            ' DoEvents runs on every exit path so the UI keeps processing messages between the
            ' definition steps.
            Application.DoEvents()
        End Try
    End Sub

    Private Sub SuggestSolution()
        Dim sol As COptQuestSolution
        Dim usol As SuggestedSolution
        Dim sval As SuggestedValue
        Dim currVar As DecisionVariable
        Try
            '----------------------------------------------------------------------
            ' Set up the suggested solution
            '----------------------------------------------------------------------
            sol = CreateSolution()
            ' The first suggested solution is built from each included variable's own
            ' SuggestedValue, which requires DefineVariables to have set OptQuestVar already.
            For Each currVar In _problem.DecisionVars
                If (currVar.Included) Then
                    sol.SetVariableValue(currVar.OptQuestVar, currVar.SuggestedValue)
                End If
            Next currVar
            AddSuggestedSolution(sol)

            '--------------------------------------------------------------------------------
            ' set up user-suggested solutions
            '--------------------------------------------------------------------------------
            For Each usol In _problem.SuggestedSolutions
                ' An engine solution is created for every user solution, but only included ones
                ' fill in values and get added.
                sol = CreateSolution()
                If (usol.Included) Then
                    For Each sval In usol.SuggestedValues
                        ' Values for decision variables that are excluded from the optimization
                        ' are skipped, so the engine never sees a variable it was not given.
                        currVar = DirectCast(usol.GetVarByID(sval.VarID), DecisionVariable)
                        If (currVar.Included) Then
                            sol.SetVariableValue(currVar.OptQuestVar, sval.Value)
                        End If
                    Next sval
                    AddSuggestedSolution(sol)
                End If
            Next usol
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        Finally
            Application.DoEvents()
        End Try
    End Sub

    Private Sub DefineOutputVariables(ByVal varList As OutputVariableCollection)
        Try
            For Each var As OutputVariable In varList
                If var.Included Then
                    ' Each included output becomes a user-controlled engine variable; during a
                    ' run, Evaluate fills its value through GetOutputVariableValues rather than
                    ' the optimizer choosing it.
                    var.OptQuestVar = New COptQuestUserControlledVariable(var.BracketedName)
                    MyBase.AddVariable(var.OptQuestVar)
                End If
            Next var
        Catch oqe As COptQuestException
            Throw oqe
        Catch bigE As System.Exception
            OptQuestEx.ShowException(bigE)
            Application.DoEvents()
        Finally
            Application.DoEvents()
        End Try

    End Sub

    Private Sub DefineConstraints(ByVal constraintList As ConstraintCollection)
        Try
            ' VaryingBoundsConstraint is cleared and then set to each included constraint whose
            ' engine object reports IsVariable. When several constraints qualify, the last one in
            ' the collection wins.
            _problem.VaryingBoundsConstraint = Nothing
            For Each constraint As Constraint In constraintList
                If constraint.Included Then
                    constraint.OptQuestConstraint = New COptQuestStringConstraint(constraint.Name, constraint.Expression)
                    MyBase.AddConstraint(constraint.OptQuestConstraint)

                    ' The expression is checked after the constraint is added, so a bad expression
                    ' throws an engine exception that propagates to the caller and stops the loop
                    ' at that constraint.
                    constraint.OptQuestConstraint.CheckExpression()
                    If constraint.OptQuestConstraint.IsVariable Then
                        _problem.VaryingBoundsConstraint = constraint.OptQuestConstraint
                    End If
                End If
            Next constraint

        Catch oqe As COptQuestException
            Throw oqe
        Catch bigE As System.Exception
            OptQuestEx.ShowException(bigE)
        Finally
            Application.DoEvents()
        End Try
    End Sub
    '
    ' Used by constraint dialog box to check one constraint
    '
    Public Sub CheckConstraint(ByVal constraint As Constraint)
        ' The check builds a throwaway model containing all the variables and only this one
        ' constraint.
        Dim dummyList As ConstraintCollection = New ConstraintCollection()
        dummyList.Add(constraint)

        Dim bitToRestore As Boolean = constraint.Included

        ' Included is forced on so DefineConstraints does not skip the constraint; the Finally
        ' block restores the caller's setting.
        constraint.Included = True

        Try

            DefineVariables(_problem.DecisionVars)
            DefineOutputVariables(_problem.OutputVars)
            DefineConstraints(dummyList)

            ' Any exception from definition or checking marks the constraint invalid and nonlinear
            ' before being rethrown to the dialog.
            CheckOptimization()

            constraint.ValidExpression = True
            constraint.LinearExpression = constraint.OptQuestConstraint.IsLinear()
            constraint.VaryingBounds = constraint.OptQuestConstraint.IsVariable()

        Catch oqe As COptQuestException
            constraint.ValidExpression = False
            constraint.LinearExpression = False
            Throw oqe

        Catch e As System.Exception
            constraint.ValidExpression = False
            constraint.LinearExpression = False
            Throw e

        Finally
            ' Every decision and output variable is detached from the throwaway engine objects,
            ' whether the check passed or failed. The constraint's own OptQuestConstraint stays
            ' set.
            constraint.Included = bitToRestore

            For Each dv As DecisionVariable In _problem.DecisionVars
                dv.OptQuestVar = Nothing
            Next dv
            For Each ov As OutputVariable In _problem.OutputVars
                ov.OptQuestVar = Nothing
            Next ov
        End Try

    End Sub
    '
    ' Used by objective dialog  box to check one objective
    '
    Public Sub CheckObjective(ByVal objective As Objective)
        Dim OQObjective As COptQuestStringObjective = Nothing

        Try
            ' No constraints are defined, so the objective is checked against the variables alone.
            DefineVariables(_problem.DecisionVars)
            DefineOutputVariables(_problem.OutputVars)

            OQObjective = New COptQuestStringObjective()

            OQObjective.SetEquation(objective.Expression)
            If (objective.Maximize) Then
                OQObjective.SetMaximize()
            Else
                OQObjective.SetMinimize()
            End If

            AddObjective(OQObjective)
            ' The linearity flag is read from the engine only after CheckOptimization succeeds; on
            ' failure both flags are cleared and the exception goes back to the dialog.
            CheckOptimization()

            objective.ValidExpression = True
            objective.LinearExpression = OQObjective.IsLinear()

        Catch oqe As COptQuestException
            objective.ValidExpression = False
            objective.LinearExpression = False
            Throw oqe

        Catch e As System.Exception
            objective.ValidExpression = False
            objective.LinearExpression = False

            Throw e

        Finally
            For Each dv As DecisionVariable In _problem.DecisionVars
                dv.OptQuestVar = Nothing
            Next dv
            For Each ov As OutputVariable In _problem.OutputVars
                ov.OptQuestVar = Nothing
            Next ov
        End Try

    End Sub

    '
    ' Used by the "Check User Solutions" button on the decision and output dialogs
    '
    Public Sub CheckUserSolutions()
        Dim sol As SuggestedSolution

        Try
            ' Engine errors while building the model are ignored, so each suggested solution still
            ' gets its own verdict even when the model as a whole does not validate.
            DefineVariables(_problem.DecisionVars)
            DefineOutputVariables(_problem.OutputVars)
            DefineConstraints(_problem.Constraints)

            CheckOptimization()
        Catch oqe As COptQuestException
            '' do nothing
        End Try

        Try
            For Each sol In _problem.SuggestedSolutions
                If (sol.Included = False) Then Continue For
                Try
                    CheckSuggestedSolution(sol)
                Catch oqe As COptQuestException
                    ' On failure, an INFEASIBLE verdict already recorded is kept; anything else
                    ' becomes NOTCHECKED. Only non-engine errors are shown to the user.
                    If sol.ConstraintFeasible <> SuggestedSolution.ConstraintFeasibleType.INFEASIBLE Then
                        sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.NOTCHECKED
                    End If
                Catch e As System.Exception
                    If sol.ConstraintFeasible <> SuggestedSolution.ConstraintFeasibleType.INFEASIBLE Then
                        sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.NOTCHECKED
                    End If
                    OptQuestEx.ShowException(e)
                End Try
            Next sol
        Catch oqe As COptQuestException
            OptQuestEx.ShowOQExException(oqe)
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        Finally
            ' The variables are always detached afterwards, matching the other check methods, so a
            ' later Setup starts from freshly created engine variables.
            For Each dv As DecisionVariable In _problem.DecisionVars
                dv.OptQuestVar = Nothing
            Next dv
            For Each ov As OutputVariable In _problem.OutputVars
                ov.OptQuestVar = Nothing
            Next ov
        End Try
    End Sub
    '
    ' To be used by the Notes dialog
    '
    Public Sub CheckUserSolution(ByVal sol As SuggestedSolution)
        Try
            ' Builds the same full model as CheckUserSolutions, then judges only the one solution
            ' passed in from the Notes dialog.
            DefineVariables(_problem.DecisionVars)
            DefineOutputVariables(_problem.OutputVars)
            DefineConstraints(_problem.Constraints)

            CheckOptimization()

            CheckOptimization()
        Catch oqe As COptQuestException
            '' do nothing
        End Try

        Try
            CheckSuggestedSolution(sol)
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        Finally
            For Each dv As DecisionVariable In _problem.DecisionVars
                dv.OptQuestVar = Nothing
            Next dv
            For Each ov As OutputVariable In _problem.OutputVars
                ov.OptQuestVar = Nothing
            Next ov
        End Try
    End Sub
    '
    ' During optimization, all user solutions intended to be run are automatically 
    ' checked before calling the Optimize method.  The same logic needs to be run
    ' if we determine a single user solution directly through the Notes dialog.
    '
    Protected Sub CheckSuggestedSolution(ByVal sol As SuggestedSolution)
        Try
            ' The verdict is decided in order: an invalid solution is INFEASIBLE; otherwise any
            ' included constraint with an invalid expression makes it BADCONSTRAINT; only then is
            ' the solution evaluated against the constraints.
            If (sol.Valid = False) Then
                sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.INFEASIBLE
                Return
            End If
            ' This relies on ValidExpression having been set earlier by ValidateProblem or
            ' CheckConstraint; this method does not check the expressions itself.
            For Each constraint As Constraint In _problem.Constraints
                If (constraint.Included = True) Then
                    If (constraint.ValidExpression = False) Then
                        sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.BADCONSTRAINT
                        Return
                    End If
                End If
            Next constraint

            ' The engine solution needs OptQuestVar on every included variable, so the Define
            ' steps must have run first, as they do in every caller.
            Dim osol As COptQuestSolution = CreateSolution()
            Dim sval As SuggestedValue
            For Each sval In sol.SuggestedValues
                Dim currVar As DecisionVariable = sol.GetVarByID(sval.VarID)
                If (currVar.Included) Then
                    osol.SetVariableValue(currVar.OptQuestVar, sval.Value)
                End If
            Next sval
            AddSuggestedSolution(osol)

            Dim constFeasibility As SuggestedSolution.ConstraintFeasibleType = SuggestedSolution.ConstraintFeasibleType.FEASIBLE
            Dim feasible As Boolean
            sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.FEASIBLE
            ' constFeasibility is not reset between constraints. The result is INFEASIBLE if any
            ' checkable constraint fails, otherwise UNDETERMINED if any constraint uses output
            ' variables, and otherwise FEASIBLE. Example: constraint A uses an output and
            ' constraint B only uses inputs but is violated; A gives UNDETERMINED, then B gives
            ' INFEASIBLE and returns.
            For Each constraint As Constraint In _problem.Constraints
                If (constraint.Included = True AndAlso constraint.ValidExpression = True) Then
                    Try
                        ' A constraint that reads user-controlled (output) variables cannot be
                        ' judged from decision values alone, so it only makes the verdict
                        ' UNDETERMINED.
                        If (constraint.OptQuestConstraint.HasUserVariables()) Then
                            constFeasibility = SuggestedSolution.ConstraintFeasibleType.UNDETERMINED
                        Else
                            feasible = osol.IsFeasible(constraint.OptQuestConstraint)
                            If (feasible = False) Then
                                constFeasibility = SuggestedSolution.ConstraintFeasibleType.INFEASIBLE
                            End If
                        End If
                        If (constFeasibility = SuggestedSolution.ConstraintFeasibleType.INFEASIBLE) Then
                            sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.INFEASIBLE
                            Return
                        ElseIf constFeasibility = SuggestedSolution.ConstraintFeasibleType.UNDETERMINED Then
                            sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.UNDETERMINED
                        End If
                    Catch oqe As COptQuestException
                        ' An engine error marks the solution UNDETERMINED and skips the remaining
                        ' constraints. Other errors are shown, and the loop moves on to the next
                        ' constraint.
                        sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.UNDETERMINED
                        Exit For
                    Catch e As System.Exception
                        OptQuestEx.ShowException(e)
                    End Try
                End If
            Next constraint

        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Protected Sub SetOptions(ByVal OQObjective As COptQuestObjective)
        Try
            ' The stop rules come first, then objective precision from the Tolerance option, and
            ' the infeasibility index is always on.
            SetStopOptions()
            SetObjPrecision(_problem.Options.Tolerance)
            SetUseInfeasibilityIndex(True)

            Select Case _problem.Options.ErrorControl
                Case Options.ErrorControlType.NONE
                    SetUseReplications(False)
                ' Fixed replications set the minimum and maximum to the same count, so every
                ' solution runs exactly that many times; with 5 fixed replications, both limits
                ' are 5.
                Case Options.ErrorControlType.FIXEDREPLICATIONS
                    SetUseReplications(True)
                    OQObjective.SetReplicationConfidence(0, 1, 1.0)
                    SetMinimumReplications(_problem.Options.NumFixedReplications)
                    SetMaximumReplications(_problem.Options.NumFixedReplications)
                ' Varying replications stop somewhere between the minimum and maximum according to
                ' the confidence level and error percentage given to the objective.
                Case Options.ErrorControlType.VARYREPLICATIONS
                    SetUseReplications(True)
                    OQObjective.SetReplicationConfidence(2, _problem.Options.ConfidenceLevelPercent, _
                                                        _problem.Options.ConfidenctErrorPct)
                    SetMinimumReplications(_problem.Options.NumMinimumReplications)
                    SetMaximumReplications(_problem.Options.NumMaximumReplications)
            End Select

        Catch oqe As COptQuestException
            Throw oqe
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Protected Sub SetStopOptions()
        Dim numDataBaseEntries As Integer
        Try
            ' Running suggested solutions caps the iterations at the number of user solutions and
            ' returns early, so the auto, manual and iteration-count stop options are ignored in
            ' that mode.
            If (_problem.Options.RunSuggestedSolutions) Then
                SetMaximumIterations(_problem.NumUserSolutions)
                Return
            End If
            If (_problem.Options.AutoStop) Then
                SetAutoStop(True)
            End If
            If (_problem.Options.ManualStop) Then
                SetUserControlledStop(True)
            End If
            If (_problem.Options.IterationCountStop) Then
                SetMaximumIterations(_problem.Options.NumIterations)
                numDataBaseEntries = GetDataBaseSize()
                ' The engine database is kept at least 1000 entries larger than the iteration
                ' limit. For example, 5000 iterations with a database of 3000 enlarges it to 6000,
                ' while a database of 10000 is left alone.
                If (_problem.Options.NumIterations + 1000 > numDataBaseEntries) Then
                    SetDataBaseSize(_problem.Options.NumIterations + 1000)
                End If
            End If
        Catch oqe As COptQuestException
            Throw oqe
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub

    ' 
    ' Validates the model with OptQuest.  It does not run optimization, or set the options.
    '
    Public Sub ValidateProblem()
        ' The objective and its engine object are created before the Try so the second block can
        ' still check the objective if the first block fails part way through.
        Dim OQObjective As COptQuestStringObjective = New COptQuestStringObjective()
        Dim objective As Objective = _problem.ActiveObjective

        Try
            ' With no constraints, objectives or user solutions there is nothing to validate. This
            ' exit happens inside the first Try, which has no Finally, so no cleanup runs and none
            ' is needed.
            If (_problem.ConstraintCount = 0 AndAlso _problem.Objectives.Count = 0 AndAlso _
                    _problem.NumUserSolutions = 0) Then
                Exit Sub
            End If

            DefineVariables(_problem.DecisionVars)
            DefineOutputVariables(_problem.OutputVars)
            DefineConstraints(_problem.Constraints)

            OQObjective.SetEquation(objective.Expression)
            If (_problem.ActiveObjective.Maximize) Then
                OQObjective.SetMaximize()
            Else
                OQObjective.SetMinimize()
            End If

            AddObjective(OQObjective)

            CheckOptimization()
            CheckOptimization()

        Catch oqe As COptQuestException
            '' do nothing
        End Try

        Try
            For Each constraint As Constraint In _problem.Constraints
                If (constraint.Included = True) Then
                    Try
                        ' A constraint that fails its own check is marked invalid and nonlinear
                        ' without stopping the checks of the others.
                        constraint.OptQuestConstraint.CheckExpression()
                        constraint.ValidExpression = True
                        constraint.LinearExpression = constraint.OptQuestConstraint.IsLinear()
                    Catch oqe As COptQuestException
                        constraint.ValidExpression = False
                        constraint.LinearExpression = False
                    Catch e As System.Exception
                        constraint.ValidExpression = False
                        constraint.LinearExpression = False
                    End Try
                End If
                Application.DoEvents()
            Next constraint

            Try
                OQObjective.CheckExpression()
                objective.ValidExpression = True
                objective.LinearExpression = OQObjective.IsLinear()
            Catch oqe As COptQuestException
                objective.ValidExpression = False
                objective.LinearExpression = False
            Catch e As System.Exception
                objective.ValidExpression = False
                objective.LinearExpression = False
            End Try
            Application.DoEvents()

            ' Suggested solutions are checked last because CheckSuggestedSolution reads the
            ' ValidExpression flags set just above.
            For Each sol As SuggestedSolution In _problem.SuggestedSolutions
                If (sol.Included) Then CheckSuggestedSolution(sol)
            Next sol
        Catch oqe As COptQuestException
            Throw oqe
        Catch e As System.Exception
            Throw e
        Finally
            ' Only included variables are detached here, but every constraint loses its engine
            ' object, so a later CheckSuggestedSolution needs the Define steps run again.
            For Each dv As DecisionVariable In _problem.DecisionVars
                If (dv.Included) Then dv.OptQuestVar = Nothing
            Next dv
            For Each ov As OutputVariable In _problem.OutputVars
                If (ov.Included) Then ov.OptQuestVar = Nothing
            Next ov
            For Each constraint As Constraint In _problem.Constraints
                constraint.OptQuestConstraint = Nothing
            Next constraint
        End Try

    End Sub
    '
    ' The following functions are overridden to check that a solution is complete
    '
    Public Overrides Sub MonitorStatus(ByVal currSol As COptQuestSolution)
        Dim ret As Boolean
        Application.DoEvents()

        ' In additional-replications or rank-and-select mode, the dedicated form callback replaces
        ' the normal handling. If that callback is unset, the method falls through to the logging
        ' and display below.
        If (IsAdditionalReplicationsMode()) Then
            If (_DisplayReplications IsNot Nothing) Then
                _DisplayReplications()
                Return
            End If
        ElseIf (IsRankAndSelectionMode()) Then
            If (_DisplayRankAndSelect IsNot Nothing) Then
                _DisplayRankAndSelect()
                Return
            End If
        End If

        ' With replications on, the log entry and solution display happen only after a solution's
        ' last replication, and earlier replications update the status alone. With 5 fixed
        ' replications, calls 1 to 4 refresh the status and call 5 logs.
        If (_problem.Options.ErrorControl <> Options.ErrorControlType.NONE) Then
            ret = IsLastReplication()
            If (ret = True) Then
                If (_logWriter IsNot Nothing) Then
                    UpdateLogFile()
                End If
                If (_DisplayStuff IsNot Nothing) Then
                    _DisplayStuff()
                End If
            Else
                If (_UpdateStatus IsNot Nothing) Then
                    _UpdateStatus()
                End If
            End If
        Else
            If (_logWriter IsNot Nothing) Then
                UpdateLogFile()
            End If

            If (_DisplayStuff IsNot Nothing) Then
                _DisplayStuff()
            End If
        End If
        Application.DoEvents()
    End Sub


    Public Sub WriteNthSolutionToModel(ByVal nBest As Integer)
        Dim currVar As DecisionVariable
        ' The nth best solution is fetched outside the Try, so engine errors there reach the
        ' caller. The writes need the OptQuestVar references Init creates, and the check and
        ' validate methods clear those references.
        Dim nthSol As COptQuestSolution = GetNthBestSolution(nBest)

        Try
            For Each currVar In _problem.DecisionVars
                If currVar.Included Then
                    _simIF.WriteValueToModel(currVar.SimulationVar, nthSol.GetVariableValue(currVar.OptQuestVar))
                End If
            Next currVar
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub
    '
    Public Overrides Sub EfficientFrontier(ByVal efSolution As COptQuestSolution)
        ' The frontier solution is not passed on; the form callback reads what it needs from the
        ' engine itself.
        If (_UpdateEF IsNot Nothing) Then _UpdateEF()
    End Sub
    '
    Public Overrides Sub Evaluate(ByVal currSol As COptQuestSolution)
        Try
            ' Both counters rise on every call, whichever evaluation mode is active.
            _GCCount += 1
            _totalReplications += 1

            _optState = OptState.OPT_RUNNING
            ' Extra replications and rank and select use their own evaluation routines, which keep
            ' track of which iteration's values are already loaded.
            If (IsAdditionalReplicationsMode()) Then
                EvaluateMoreReplications(currSol)
                Return
            ElseIf (IsRankAndSelectionMode()) Then
                EvaluateRankAndSelect(currSol)
                Return
            End If

            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
            Application.DoEvents()

            If (_problem.Options.ErrorControl <> Options.ErrorControlType.NONE) Then
                ' With replications, values are pushed only on replication 1 of each solution, and
                ' later replications reuse them. Iteration 1 also resets the simulation's
                ' replication state with InitforMoreReplications(0), so a new run starts counting
                ' afresh.
                If (currSol.GetReplication() = 1) Then
                    If (currSol.GetIteration() = 1) Then
                        _simIF.InitforMoreReplications(0)
                    End If
                    _simIF.SetVariableValues(currSol)
                End If
            Else
                If (currSol.GetIteration() = 1) Then
                    _simIF.InitforMoreReplications(0)
                End If
                _simIF.SetVariableValues(currSol)
            End If
            ' The replication number is passed through so the simulation can tell repeated runs of
            ' the same solution apart.
            _simIF.RunSimulation(currSol.GetReplication())
            If (_simIF.SimulationError = False) Then
                _simIF.GetOutputVariableValues(currSol)
            Else
                ' A simulation error becomes an engine exception carrying the engine's
                ' evaluate-error code and a localized message, and the catch below rethrows it to
                ' the engine.
                Dim strings As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)
                Dim oqe As COptQuestException = New COptQuestException(GetEvaluateException(), strings.GetString("STR_SIMULATIONERROR"))
                Throw oqe
            End If

            Application.DoEvents()
        Catch oqe As COptQuestException
            Throw oqe
        Catch e As System.Exception
            ' Non-engine exceptions are shown and swallowed, so the engine proceeds without
            ' outputs having been read for this solution.
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Protected Sub EvaluateMoreReplications(ByVal currSol As COptQuestSolution)
        Application.DoEvents()
        Dim iter As Integer = currSol.GetIteration()
        Dim rep As Integer = currSol.GetReplication()

        ' Values are pushed only when the iteration changes. The simulation is primed with rep - 1
        ' finished replications so its numbering continues: if the first call for an iteration
        ' arrives with rep 6, InitforMoreReplications receives 5.
        If (iter <> _lastIteration) Then
            _lastIteration = iter
            _simIF.SetVariableValues(currSol)
            _simIF.InitforMoreReplications(rep - 1)
        End If

        _simIF.RunSimulation(rep)
        If (_simIF.SimulationError = False) Then
            _simIF.GetOutputVariableValues(currSol)
        Else
            Dim strings As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)
            Dim oqe As COptQuestException = New COptQuestException(GetEvaluateException(), strings.GetString("STR_SIMULATIONERROR"))
            Throw oqe
        End If

        Application.DoEvents()
    End Sub

    Private Sub Trace()
        Dim currSol As COptQuestSolution
        Try
            currSol = GetCurrentSolution()
            ' Appends one line per call to Trace.log in the user's temp folder. Every exception is
            ' swallowed, so tracing can never interrupt a run.
            Dim log As String = System.IO.Path.GetTempPath + "Trace.log"
            Dim logWriter As StreamWriter = New StreamWriter(log, True)
            Dim temp As String

            temp = "Iteration = " + currSol.GetIteration.ToString + _
                    "  Replication = " + currSol.GetReplication().ToString + _
                    "  Obj Value = " + currSol.GetObjectiveValue.ToString

            logWriter.WriteLine(temp)
            logWriter.Close()

        Catch e As System.Exception

        End Try
    End Sub

    Private Sub TraceDecVars(ByVal currSol As COptQuestSolution)
        Try
            ' Writes one line per decision variable to the same Trace.log. Any exception is
            ' swallowed, leaving whatever lines were already written.
            Dim log As String = System.IO.Path.GetTempPath + "Trace.log"
            Dim logWriter As StreamWriter = New StreamWriter(log, True)
            Dim temp As String

            temp = "Solution for iteration = " + currSol.GetIteration.ToString
            logWriter.WriteLine(temp)
            For Each currVar As DecisionVariable In _problem.DecisionVars
                temp = currVar.Name + " = " + currSol.GetVariableValue(currVar.OptQuestVar).ToString
                logWriter.WriteLine(temp)
            Next currVar

            logWriter.Close()

        Catch e As System.Exception

        End Try
    End Sub

    Protected Sub EvaluateRankAndSelect(ByVal currSol As COptQuestSolution)
        Application.DoEvents()
        Dim iter As Integer = currSol.GetIteration()
        Dim rep As Integer = currSol.GetReplication()

        ' Follows the same scheme as EvaluateMoreReplications; RunRankAndSelect resets
        ' _lastIteration to -1 so the first solution's values are always pushed.
        If (iter <> _lastIteration) Then
            _lastIteration = iter
            _simIF.SetVariableValues(currSol)
            _simIF.InitforMoreReplications(rep - 1)
        End If

        _simIF.RunSimulation(rep)
        If (_simIF.SimulationError = False) Then
            _simIF.GetOutputVariableValues(currSol)
        Else
            Dim strings As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)
            Dim oqe As COptQuestException = New COptQuestException(GetEvaluateException(), strings.GetString("STR_SIMULATIONERROR"))
            Throw oqe
        End If

        Application.DoEvents()
    End Sub

    Protected Sub UpdateLogFile()
        Dim bestSol As COptQuestSolution
        Dim currSol As COptQuestSolution
        Dim line As String
        Dim feasible As String
        Dim value As Double
        Dim value2 As Double
        Dim currVar As DecisionVariable
        Dim currOVar As OutputVariable
        Dim obj As Objective
        Dim currConstraint As Constraint

        Try
            ' Callers only reach this method with _logWriter set. Each entry compares the current
            ' solution with the engine's best one.
            currSol = GetCurrentSolution()
            bestSol = GetBestSolution()

            line = "Simulation: " + currSol.GetIteration.ToString()
            ' A solution is flagged as the new best when the best solution's iteration number
            ' equals the current one.
            If (bestSol.GetIteration = currSol.GetIteration) Then
                line = line + "   ****NEW BEST SOLUTION****"
            End If
            _logWriter.WriteLine(line)
            _logWriter.WriteLine(DateTime.Now.ToString)

            If (_problem.Options.ErrorControl <> Options.ErrorControlType.NONE) Then
                line = "Number of Replications: " + currSol.GetReplication().ToString()
                _logWriter.WriteLine(line)
            End If
            ' Only varying replications report the standard deviation and the engine's reason for
            ' ending the replications.
            If (_problem.Options.ErrorControl = Options.ErrorControlType.VARYREPLICATIONS) Then
                line = "Std Dev = " + currSol.GetReplicationStandardDeviation().ToString()
                line = line + "  Termination Reason = " + currSol.GetReplicationTerminationReasonString()
                _logWriter.WriteLine(line)
            End If

            _logWriter.WriteLine("  ")
            _logWriter.WriteLine("Values of Decision Variables")
            For Each currVar In _problem.DecisionVars
                If (currVar.Included) Then
                    value = currSol.GetVariableValue(currVar.OptQuestVar)
                    line = currVar.Name + ":  " + value.ToString
                    _logWriter.WriteLine(line)
                End If
            Next currVar
            _logWriter.WriteLine("  ")
            _logWriter.WriteLine("Values of Output Variables")
            For Each currOVar In _problem.OutputVars
                If (currOVar.Included) Then
                    value = currSol.GetVariableValue(currOVar.OptQuestVar)
                    line = currOVar.Name + ":  " + value.ToString
                    _logWriter.WriteLine(line)
                End If
            Next currOVar

            _logWriter.WriteLine("  ")
            obj = _problem.ActiveObjective()
            If (obj Is Nothing = False) Then
                value = currSol.GetObjectiveValue()
                value2 = bestSol.GetObjectiveValue()
                line = obj.Name + ":  " + value.ToString + "(Best = " + value2.ToString
                ' The Infeasible marker depends on whether the engine's best solution is feasible,
                ' not on the current solution.
                If (IsBestFeasible() = False) Then
                    line = line + "  Infeasible"
                End If
                line = line + ")"

                _logWriter.WriteLine(line)
            End If

            For Each currConstraint In _problem.Constraints
                If (currConstraint.Included = True) Then
                    line = currConstraint.Name + ":  "
                    ' Constraint feasibility is reported for the best solution, and the linearity
                    ' label comes from the flag set during earlier validation.
                    If (bestSol.IsFeasible(currConstraint.OptQuestConstraint) = True) Then
                        feasible = "feasible"
                    Else
                        feasible = "infeasible"
                    End If
                    If (currConstraint.LinearExpression = True) Then
                        line = line + "Linear "
                    Else
                        line = line + "NonLinear "
                    End If
                    line = line + feasible
                    _logWriter.WriteLine(line)
                End If
            Next currConstraint

            _logWriter.WriteLine("  ")
            _logWriter.WriteLine("  ")
            _logWriter.Flush()
        Catch oqe As COptQuestException
            OptQuestEx.ShowOQExException(oqe)
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub

    Protected Sub WriteOutputValuesToLog()
        Dim currSol As COptQuestSolution
        Dim currOVar As OutputVariable
        Dim line As String
        Dim value As Double

        Try
            ' Returns quietly when logging was disabled in Init. Otherwise it writes the outputs
            ' of the current replication only.
            If (_logWriter Is Nothing) Then
                Exit Sub
            End If
            currSol = GetCurrentSolution()

            line = "Output Variables at Replication: " + currSol.GetReplication().ToString()
            _logWriter.WriteLine(line)
            For Each currOVar In _problem.OutputVars
                If (currOVar.Included = True) Then
                    value = currSol.GetVariableValue(currOVar.OptQuestVar)
                    line = currOVar.Name + ":  " + value.ToString
                    _logWriter.WriteLine(line)
                End If
            Next currOVar
            _logWriter.WriteLine("  ")
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub

    '---------------------------------------------------------------------------------------
    ' Public Methods
    '---------------------------------------------------------------------------------------
    Public Sub Setup()
        Try
            ' Init must come before the simulation is initialised, because Init defines the engine
            ' model. On any failure, the state becomes COMPLETE so OptimizationRunning reports
            ' False, and an engine message is kept in _terminationText.
            Init()
            _simIF.SimulationInit()
        Catch oqe As COptQuestException
            _terminationText = oqe.Description
            _optState = Optimization.OptState.OPT_COMPLETE
            Throw oqe
        Catch e As System.Exception
            _optState = Optimization.OptState.OPT_COMPLETE
            Throw e
        End Try
    End Sub
    '
    Public Sub Run()
        Try
            ' The state moves to ENGINITIALIZING before Optimize so the status display shows the
            ' engine starting.
            _optState = OptState.OPT_ENGINITIALIZING
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
            m_OptSummary = New OptSummary(Me)
            m_OptSummary.SetOptStartTime()

            Optimize()

        Catch oqe As COptQuestException
            _terminationText = oqe.Description
            Throw oqe
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
            Throw e
        Finally
            ' The Finally block always records the end time, runs OptimizeComplete and prints the
            ' summary, even when Optimize throws. OptimizeComplete resets _terminationText, so the
            ' text callers see afterwards comes from the termination code.
            m_OptSummary.SetOptEndTime()
            OptimizeComplete()

            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
            If _logWriter IsNot Nothing Then m_OptSummary.PrintSummary(_logWriter)
        End Try
    End Sub
    '
    Private Sub OptimizeComplete()
        Dim strings As ResourceManager = New ResourceManager(MyStrings, Me.GetType().Assembly)
        Try
            ' Only codes 5 and 4 receive a message; any other code leaves the text empty,
            ' including 3, which OptimalSolutionFound still counts as optimal.
            _optState = OptState.OPT_COMPLETE
            _terminationReason = GetTerminationReason()
            _terminationText = ""

            If (_terminationReason = 5) Then
                _terminationText = strings.GetString("STR_OPTSOLUTION")
            ElseIf (_terminationReason = 4) Then
                _terminationText = strings.GetString("STR_AUTOSTOP")
            End If
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Public Sub RunMoreIterations(ByVal numIterations As Integer)

        Try
            ' Continues from the engine's existing state with the given number of extra
            ' iterations. All exceptions are shown rather than rethrown, and the Finally block
            ' forces COMPLETE even if OptimizeComplete was skipped.
            _optState = OptState.OPT_RUNNING
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
            SetAdditionalIterations(numIterations)
            m_OptSummary = New OptSummary(Me)
            m_OptSummary.SetOptStartTime()

            OptimizeAdditional()
            OptimizeComplete()

        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        Finally
            _optState = OptState.OPT_COMPLETE
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()

            ' A fresh summary times only the additional iterations before it is appended to the
            ' log.
            m_OptSummary.SetOptEndTime()
            If _logWriter IsNot Nothing Then m_OptSummary.PrintSummary(_logWriter)

        End Try

    End Sub

    Public Sub RunMoreReplications(ByVal numReps As Integer, ByVal numSolutions As Integer)
        Try
            ' _lastIteration is reset so the first solution revisited has its values pushed into
            ' the simulation. No summary is created or printed for extra replications.
            _numReplicationSolutions = numSolutions
            _optState = OptState.OPT_RUNNING
            _lastIteration = -1
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()

            SetAdditionalReplications(numReps)
            SetAdditionalReplicationsSolutions(numSolutions)
            _refinedSolutions = True
            OptimizeAdditional()
            OptimizeComplete()


        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        Finally
            _optState = OptState.OPT_COMPLETE
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
        End Try
    End Sub

    Public Sub RunRankAndSelect(ByVal IZone As Double, ByVal probability As Double, ByVal numReps As Integer, ByVal numSolutions As Integer)
        Try
            _numRankSelectSolutions = numSolutions
            _optState = OptState.OPT_RUNNING
            _lastIteration = -1
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()

            ' These engine settings stay in force for later runs; SetMaximumReplications replaces
            ' the maximum that SetOptions configured.
            SetMaximumReplications(numReps)
            SetRankAndSelectionSolutions(numSolutions)
            SetRankAndSelectionCorrectProbability(probability)
            SetRankAndSelectionIndifferenceZone(IZone)

            _refinedSolutions = True
            RankAndSelect()
            OptimizeComplete()


        Catch oqe As COptQuestException
            ' Errors are shown to the user rather than rethrown, and the Finally block marks the
            ' run COMPLETE either way.
            OptQuestEx.ShowOQExException(oqe)
        Catch e As System.Exception
            OptQuestEx.ShowException(e)
        Finally
            _optState = OptState.OPT_COMPLETE
            If (_UpdateStatus IsNot Nothing) Then _UpdateStatus()
        End Try
    End Sub

End Class
