Imports com.qualavan.optquest
Imports QualaVan.Optimization

Public Class SimulationIF
    Implements IDisposable

    Private _oModel As Arena.Model

    ' COM connection object
    Public WithEvents m_oArena As Arena.Application

    Private WithEvents m_modelLogic As Arena.ModelLogic

    'Optimization for Arena Variables
    Private _problem As ProblemDefinition
    Private _versionNumber As Integer
    Private _ModelName As String

    'State Flags
    Private _ArenaActivated As Boolean
    Private _ArenaStop As Boolean
    Private _DemoVersion As Boolean
    Private _ArenaError As Boolean
    Private _SimanWarning As Boolean
    Private _EventStartOver As Boolean
    Private _EventReplicationComplete As Boolean
    Private _EventStepDone As Boolean

    Private _DefaultQuietMode As Boolean
    Private _DefaultBatchMode As Boolean
    Private _DefaultPause As Boolean
    Private _DefaultRunInFullScreen As Boolean
    Private _DefaultRunMaximumReplications As Double
    Private _ArenaLengthofReplication As Double

    Private _ArenaInformation As ArenaInformation

    'event dispatch ids
    Private Const DISPID_EventFire As Integer = 1

    'Arena Model object methods
    Private Const DISPID_Open As Integer = 2
    Private Const DISPID_Save As Integer = 3

    'Arena Model run events
    Private Const DISPID_RunBegin As Integer = 10
    Private Const DISPID_RunBeginSimulation As Integer = 11
    Private Const DISPID_RunBeginReplication As Integer = 12
    Private Const DISPID_RunEndReplication As Integer = 13
    Private Const DISPID_RunEndSimulation As Integer = 14
    Private Const DISPID_RunEnd As Integer = 15

    'Arena Model debugging events
    Private Const DISPID_Step As Integer = 20
    Private Const DISPID_Pause As Integer = 21
    Private Const DISPID_Resume As Integer = 22
    Private Const DISPID_FastForward As Integer = 23
    Private Const DISPID_Restart As Integer = 24
    Private Const DISPID_Break As Integer = 25

    'Arena Model other events
    Private Const DISPID_Keystroke As Integer = 30
    Private Const DISPID_Observation As Integer = 31
    Private Const DISPID_Event As Integer = 34
    Private Const DISPID_Read As Integer = 35
    Private Const DISPID_Write As Integer = 36
    Private Const DISPID_Close As Integer = 37
    Private Const DISPID_ClearStats As Integer = 38

    'Arena user variables
    Private Const DISPID_UserEq As Integer = 39
    Private Const DISPID_UserFn As Integer = 40

    'Arena user modules
    Private Const DISPID_UserRule As Integer = 41
    Private Const DISPID_UserInteg As Integer = 42
    Private Const DISPID_UserIntegInit As Integer = 43

    'Arena SIMAN processor events
    Private Const DISPID_SimanError As Integer = 44

    'Arena real-time interface
    Private Const DISPID_RTInit As Integer = 50
    Private Const DISPID_RTSend As Integer = 51
    Private Const DISPID_RTReceive As Integer = 52
    Private Const DISPID_RTTerm As Integer = 53

    'Arena CephLab Functions
    Private Const DISPID_InitMaxTimeAdvance As Integer = 54
    Private Const DISPID_GetMaxTimeAdvance As Integer = 55

    Private Const MYSTRINGS As String = "QualaVan.OptQuestNETApp.ArenaStrings"

    '
    ' Constructors
    '
    Public Sub New(ByVal problem As ProblemDefinition)
        _problem = problem
        _oModel = Nothing
        m_oArena = Nothing
        _ArenaActivated = False
        _ArenaStop = False
        _ArenaError = False
        _SimanWarning = False
    End Sub

    '
    ' Destructor
    ' 
    Public Sub Dispose() Implements System.IDisposable.Dispose

        ' ResetSimulation rethrows its exceptions, so Dispose can throw.
        RestoreOriginalValues()
        ResetSimulation()

    End Sub

#Region "Properties"

    '
    ' IP Interface properties
    '
    Public Shared ReadOnly Property OptQuestLicense() As Integer
        Get
            Return 975843298
        End Get
    End Property

    Public ReadOnly Property DemoVersion() As Boolean
        Get
            Return _DemoVersion
        End Get
    End Property

    Public Shared ReadOnly Property ManualNodeRefresh() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property StopOpt() As Boolean
        Get
            Return _ArenaStop
        End Get
        Set(ByVal Value As Boolean)
            _ArenaStop = Value
        End Set
    End Property

    Public ReadOnly Property SimulationError() As Boolean
        Get
            Return _ArenaError
        End Get
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            Return _ModelName
        End Get
    End Property

    Public Shared ReadOnly Property SupportsErrorControl() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Shared ReadOnly Property SupportsRankSelect() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Shared ReadOnly Property SupportsAdditionalReplications() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

    '
    ' Arena IP methods
    '
    Public Property ProblemDefn() As ProblemDefinition
        Get
            Return _problem
        End Get
        Set(ByVal Value As ProblemDefinition)
            _problem = Value
        End Set
    End Property

    Public Sub LoadModelData()
        Try
            ArenaLoadModelData(_problem)
            ' The model is ended after its data is read. Errors inside ArenaLoadModelData are
            ' shown there and not rethrown.
            _oModel.End()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Public Sub ArenaLoadModelData(ByVal prob As ProblemDefinition)
        Try
            'get the XML abstraction of the optimization model
            Dim arenaInfo As New ArenaInformation
            ' The optimisation description comes from the model as an XML string and is parsed
            ' into controls and outputs.
            Dim infoXML As String = _oModel.SIMAN.OptQuestInfo
            arenaInfo.ReadXML(infoXML)
            prob.ModelName = ModelName

            'add the control information from the model info collection
            If arenaInfo.SimulationVariables.Count = 0 Then
                Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)
                MessageBox.Show(rm.GetString("STR_NOCONTROLS"), rm.GetString("STR_ERROR"))
                ' Failure is flagged on _problem even when prob is a scratch problem, so callers
                ' that load into a new ProblemDefinition must check _problem.LoadFailed
                ' afterwards.
                _problem.LoadFailed = True
                Return
            End If

            For Each simVar As SimulationVariable In arenaInfo.SimulationVariables
                Dim optVar As DecisionVariable = prob.AddVariable()
                optVar.SimulationVar = simVar
                ' Controls and outputs read from the model start excluded. Only included ones are
                ' written or read during a run.
                optVar.Included = False
                optVar.Name = simVar.DisplayName

                'for resource variables: use the resources value +/- 1.
                If simVar.ControlType = SimulationVariable.SimulationVariableType.RESOURCE Then
                    optVar.Type = DecisionVariable.VariableType.VARDISCRETE
                    optVar.DiscreteStepSize = 1
                    ' Resource bounds are the current capacity plus or minus 1, never below the
                    ' current value when that would reach zero. For example, 3 gives 2 to 4, and 1
                    ' gives 1 to 2.
                    If simVar.CurrentValue - 1 > 0 Then
                        optVar.LowerBound = simVar.CurrentValue - 1
                    Else
                        optVar.LowerBound = simVar.CurrentValue
                    End If
                    optVar.UpperBound = simVar.CurrentValue + 1
                    optVar.SuggestedValue = simVar.CurrentValue
                Else
                    'non-resource variables: use +/- 10%
                    optVar.Type = DecisionVariable.VariableType.VARCONTINUOUS
                    optVar.Name = simVar.DisplayName
                    optVar.SuggestedValue = simVar.CurrentValue
                    ' Negative values swap the factors so the lower bound stays below the upper.
                    ' For example, 50 gives 45 to 55, and -50 gives -55 to -45. A value of 0 gives
                    ' bounds 0 to 0.
                    If simVar.CurrentValue >= 0 Then
                        optVar.LowerBound = 0.9 * simVar.CurrentValue    '10% off value
                        optVar.UpperBound = 1.1 * simVar.CurrentValue
                    Else
                        optVar.LowerBound = 1.1 * simVar.CurrentValue    '10% off negative value
                        optVar.UpperBound = 0.9 * simVar.CurrentValue
                    End If
                End If

                ' Pumping messages lets the UI set LoadFailed, which cancels the load after the
                ' current item.
                Application.DoEvents()
                If _problem.LoadFailed Then Return
            Next

            For Each simOutput As SimulationOutput In arenaInfo.SimulationOutputs
                Dim outputvar As OutputVariable = prob.AddOutputVariable()
                outputvar.SimulationOutput = simOutput
                outputvar.Included = False
                outputvar.Name = simOutput.DisplayName
                Application.DoEvents()
                If _problem.LoadFailed Then Return
            Next

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            _problem.LoadFailed = True
        End Try
    End Sub

    Public Sub UpdateProblemFromModel()
        Try
            ' Make a new empty problem to hold the model data
            Dim newproblem As New ProblemDefinition
            ArenaLoadModelData(newproblem)

            ' If the model is not good for some reason, give up
            If _problem.LoadFailed Then Return

            ' Update source names
            newproblem.ModelName = Me.ModelName

            'verify the current model matches the .ini file
            If (_problem.VB6OptFile) Then
                _problem.ModelName = Me.ModelName
            ElseIf String.Compare(Me.ModelName, _problem.ModelName, True) <> 0 Then
                Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)
                Dim sMsg As String = rm.GetString("STR_ARENAMODEL") + Me.ModelName + vbCrLf + rm.GetString("STR_OPTMODEL") + _problem.ModelName + vbCrLf + rm.GetString("STR_CONTINUE")
                If MessageBox.Show(sMsg, rm.GetString("STR_WARNING"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                    _problem.LoadFailed = True
                    Return
                Else
                    _problem.ModelName = Me.ModelName
                End If
            End If
            Application.DoEvents()

            ' Incorporate variable changes from model
            UpdateVariablesFromModel(newproblem)
            If _problem.LoadFailed Then Return
            ' Now object graph reflect current model
            Me.UpdateOutputVariablesFromModel(newproblem)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    'set the variable values in the current arena model
    Public Sub SetVariableValues(ByVal currSol As COptQuestSolution)
        Try
            ' The model is started over before any value is written, so each trial begins from a
            ' fresh run state.
            ArenaStartOver()
            Dim model As Arena.SIMAN
            model = _oModel.SIMAN
            For Each var As DecisionVariable In _problem.DecisionVars
                If var.Included Then
                    Dim symbolNum As Integer = var.SimulationVar.SymbolNumber
                    Dim val As New OQDouble(currSol.GetVariableValue(var.OptQuestVar))
                    ' Trial values are rounded to four decimal places before being written, e.g.
                    ' 12.345678 becomes 12.3457.
                    Dim roundedVal As Double = val.RoundToNPlaces(4)
                    If var.SimulationVar.ControlType = SimulationVariable.SimulationVariableType.RESOURCE Then
                        ' Both the initial and the current value are written, for resources and
                        ' for variables alike. Control types other than RESOURCE and VARIABLE are
                        ' skipped.
                        model.InitialResourceCapacityFractional(symbolNum) = roundedVal
                        model.ResourceCapacityFractional(symbolNum) = roundedVal
                    ElseIf var.SimulationVar.ControlType = SimulationVariable.SimulationVariableType.VARIABLE Then
                        model.InitialVariableArrayValue(symbolNum) = roundedVal
                        model.VariableArrayValue(symbolNum) = roundedVal
                    End If
                End If
            Next
            model = Nothing
        Catch ex As COptQuestException
            ' OptQuest exceptions are shown and rethrown without setting the error flag. Other
            ' exceptions also mark a simulation error.
            OptQuestEx.ShowOQExException(ex)
            Throw ex
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            _ArenaError = True
            Throw ex
        End Try
    End Sub

    'get the output variable values in the current arena model
    Public Sub GetOutputVariableValues(ByVal currSol As COptQuestSolution)
        Try
            Dim val As Double
            Dim model As Arena.SIMAN
            model = _oModel.SIMAN
            For Each outputVar As OutputVariable In _problem.OutputVars
                If outputVar.Included Then
                    Dim symbolNum As Integer = outputVar.SimulationOutput.SymbolNumber
                    Select Case outputVar.SimulationOutput.ResponseType
                        Case SimulationOutput.SimulationOutputType.COUNTER
                            val = model.CounterValue(symbolNum)
                        Case SimulationOutput.SimulationOutputType.CSTAT
                            val = model.CStatAverage(symbolNum)
                        Case SimulationOutput.SimulationOutputType.DSTAT
                            val = model.DStatAverage(symbolNum)
                        Case SimulationOutput.SimulationOutputType.OUTPUT
                            val = model.OutputStatisticValue(symbolNum)
                        Case SimulationOutput.SimulationOutputType.TALLY
                            val = model.TallyAverage(symbolNum)
                        Case SimulationOutput.SimulationOutputType.VARIABLE
                            val = model.VariableArrayValue(symbolNum)
                        Case SimulationOutput.SimulationOutputType.UNKNOWN
                            ' VBAVARIABLE outputs are rejected, and the exception is shown,
                            ' flagged as a simulation error and rethrown.
                            Throw New Exception("SimIF.GetOutputVariableValues(): Bad output var type")
                    End Select
                    currSol.SetVariableValue(outputVar.OptQuestVar, val)
                End If
            Next
            model = Nothing
        Catch ex As COptQuestException
            OptQuestEx.ShowOQExException(ex)
            Throw ex
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            _ArenaError = True
            Throw ex
        End Try
    End Sub

    'run the simulation model
    Public Sub RunSimulation(ByVal replication As Integer)
        Try
            ' End time and between-replication statistics are set only on the first replication.
            ' Later replications keep whatever the model already holds.
            If replication = 1 Then
                _oModel.SIMAN.RunEndTime = _ArenaLengthofReplication
                _oModel.SIMAN.InitializeStatisticsBetweenReplications = True
            End If
            ' The replication limit always stays two above the requested replication, e.g.
            ' replication 1 gives a limit of 3. The wait below ends on the replication-end
            ' notification, not on the run reaching its limit.
            _oModel.SIMAN.RunMaximumReplications = replication + 2
            ' Cleared before Go so a completion flag left from an earlier replication cannot end
            ' the wait at once.
            _EventReplicationComplete = False
            _oModel.Go(Arena.smGoType.smGoReturn)

            ' There is no timeout. The loop exits only when StopOpt is set, a SIMAN error or
            ' exception sets the error flag, or the status handler reports a replication end (case
            ' 13 or 25).
            Do
                'allow windows messages to be exchanged for the next few cycles
                For i As Integer = 0 To 10
                    Application.DoEvents()
                Next
                If _ArenaStop Or _ArenaError Then
                    Exit Do
                ElseIf _EventReplicationComplete Then
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Throw ex
        End Try
    End Sub

    ' Initialize the model for further replications
    Public Sub InitforMoreReplications(ByVal completedReplications As Integer)
        Try
            _oModel.SIMAN.RunEndTime = _ArenaLengthofReplication
            _oModel.SIMAN.InitializeStatisticsBetweenReplications = True
            ' Tells the model how many replications are already done, so further runs continue the
            ' count instead of restarting at zero.
            _oModel.PreviousReplications = completedReplications
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Throw ex
        End Try
    End Sub

    'connect to arena
    Public Sub Connect()

        Try

            ' Don't reconnect if we're already connected
            If Not m_oArena Is Nothing Then Return

            Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)

            ' Bind to the Arena object model through the generic GetObject
            m_oArena = DirectCast(GetObject("", "Arena.Application"), Arena.Application)

            ' Now check the demo limits
            ' Accessing the m_oArena and its properties should start Arena
            _DemoVersion = Not m_oArena.HasOptQuestLicense

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try


    End Sub



    '  This initialization routine is called only when the OptQuestAccess Load button is pushed
    '  by the user, or on start-up if a model is currently active and loaded
    ' 
    Public Sub Init()
        Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)
        Try
            ' Reopen COM connection to Arena
            ' Bind to the Arena object model through the generic GetObject
            If m_oArena Is Nothing Then m_oArena = DirectCast(GetObject("", "Arena.Application"), Arena.Application)
            If m_oArena.Models.Count = 0 Then

                'abort if there are no models open in Arena
                MessageBox.Show(rm.GetString("STR_NOARENAMODEL"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                _problem.LoadFailed = True
                Return
            End If

            If Not _oModel Is Nothing Then
                ' Any previously attached model has its run settings restored before the reference
                ' is dropped. Errors are ignored so that reattaching can still proceed.
                Try
                    ' RestoreOriginalValues may set something in the model that EndSimulation clobbers
                    ' RestoreOriginalValues is the thing to call from the user GUI
                    RestoreOriginalValues()
                    ResetSimulation()
                    _oModel = Nothing
                Catch ex As Exception
                End Try
            End If

            ' Connect to the current Model object
            For Each oModel As Arena.Model In m_oArena.Models
                ' Only the first model found with a non-zero state is handled. Answering No
                ' cancels the load, and Yes ends that one model.
                If oModel.State <> Arena.smStateType.smStateModelEdit Then
                    If MessageBox.Show(oModel.Name & rm.GetString("STR_MODELRUNNING"), rm.GetString("STR_ERROR"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand) = DialogResult.Yes Then
                        oModel.End()
                        Application.DoEvents()
                        Exit For
                    Else
                        _problem.LoadFailed = True
                        Exit For
                    End If
                End If
            Next
            If _problem.LoadFailed Then Return
            Application.DoEvents()

            ' Quiet the event stream (saves some processing)
            m_oArena.EventFilter(Arena.smEventFilterOption.smSetEventMask, 1)

            'Initialize the Arena model object
            _oModel = m_oArena.ActiveModel

            'Initialize the replications
            Try
                ' A failure here is reported as a licence problem, and End terminates the whole
                ' process at once, with no cleanup or Dispose.
                _oModel.PreviousReplications = 0
            Catch ex As Exception
                MessageBox.Show(rm.GetString("STR_INVALIDLICENSE"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End
            End Try

            ' Hooked so that SIMAN errors and warnings from this model reach
            ' ModelLogic_SimanError.
            m_modelLogic = _oModel.ModelLogic


            If _DemoVersion Then
                If _oModel.AreDemoLimitsExceeded Then
                    MessageBox.Show(rm.GetString("STR_DEMOLIMITS"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    _problem.LoadFailed = True
                    Return
                End If
            End If

            _oModel.StartOver()

            ' The model is polled until it leaves states 5 and 3. Any state other than 4
            ' afterwards is reported as a model error.
            Do While _oModel.State = Arena.smStateType.smStateChecking Or _oModel.State = Arena.smStateType.smStateInitializing
                Application.DoEvents()
            Loop

            If _oModel.State <> Arena.smStateType.smStateInitialized Then
                MessageBox.Show(_oModel.Name & rm.GetString("STR_MODELERRORS"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                _problem.LoadFailed = True
                Return
            End If

            _versionNumber = m_oArena.Version
            _ModelName = _oModel.FullName
            Application.DoEvents()

            ' The run settings are captured before quiet and full-screen mode are overridden, and
            ' ResetSimulation restores them. Reordering these lines would save the overridden
            ' values instead.
            _DefaultQuietMode = _oModel.QuietMode
            _DefaultBatchMode = _oModel.BatchMode
            _DefaultPause = _oModel.PauseBetweenReplications
            _DefaultRunInFullScreen = _oModel.RunInFullScreenMode

            _oModel.QuietMode = True
            _oModel.RunInFullScreenMode = False

            _ArenaStop = False
            _ArenaError = False

            If _problem.LoadFailed Then Return

            _DefaultRunMaximumReplications = _oModel.SIMAN.RunMaximumReplications
            _ArenaLengthofReplication = _oModel.SIMAN.RunEndTime
            ' A run end time of 10^20 or more is rejected, because each replication needs a finite
            ' length to be rerun for every trial.
            If _ArenaLengthofReplication >= 10 ^ 20 Then
                MessageBox.Show(rm.GetString("STR_INFINITEREPLICATION"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                _problem.LoadFailed = True
                Return
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            MessageBox.Show(rm.GetString("STR_CONNECTERROR"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            _problem.LoadFailed = True
        End Try
    End Sub

    ' Default Arena properties were saved when connecting for each control that was included.
    ' This method restores them to their preconnected state
    Public Sub ResetSimulation()
        Try
            ' ArenaEnd runs before End, and the saved settings are written back only after End.
            ArenaEnd()
            If Not _oModel Is Nothing Then
                _oModel.End()
                _oModel.QuietMode = _DefaultQuietMode
                _oModel.BatchMode = _DefaultBatchMode
                _oModel.PauseBetweenReplications = _DefaultPause
                _oModel.RunInFullScreenMode = _DefaultRunInFullScreen
                ' Cleared so the next attach or run does not count replications from this session.
                _oModel.PreviousReplications = 0
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Throw ex
        End Try
    End Sub

    Public Sub RestoreOriginalValues()
        ' Now handled by the ResetSimulation method.
    End Sub

    ' Reset the Arena model to the starting run state
    Private Sub ArenaStartOver()
        Try
            ' Cleared before StartOver so only the notification raised by this start-over (case
            ' 38) releases the wait.
            _EventStartOver = False
            _oModel.End()
            _oModel.StartOver()
            ' There is no timeout. Besides the start-over notification, only StopOpt or a failed
            ' load ends the wait, and both return with the model not yet restarted.
            Do Until Me._EventStartOver
                If Me._ArenaStop Then Return
                'The following FOR loop is used to wait for the stepper to catch up
                'The loop was originally 10 however inadvertant packet dropping was occurring
                'Increasing the loop to 100 resolves this problem at the expense of
                ' decreasing the quickness of optimization
                For i As Integer = 1 To 100
                    Application.DoEvents()
                Next
                If Me._problem.LoadFailed Then Return
            Loop
        Catch ex As Exception
            _ArenaError = True
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    'The default method for processing simulation events across the DLL - entry
    Private Sub _oArena_StatusNotification1(ByVal nType As Integer, ByVal nInfo As Integer, ByVal sText As String) Handles m_oArena.StatusNotification
        Try
            If nType = 100 Then

                Select Case nInfo

                    Case 10
                        ' Simulation start

                    Case 12
                        ' Replication start

                    Case 13
                        ' Replication end
                        _EventReplicationComplete = True

                    Case 20
                        ' Releases the wait in ArenaEnd after it calls Step.
                        _EventStepDone = True

                    Case 25
                        ' Simulation end
                        ' m_oModel.QuietMode is TRUE here
                        _oModel.QuietMode = False
                        ' Case 25 also counts as a completed replication, so RunSimulation stops
                        ' waiting on either 13 or 25.
                        _EventReplicationComplete = True

                    Case 38
                        ' Releases the wait loop in ArenaStartOver.
                        _EventStartOver = True

                    Case 44

                End Select
            End If
        Catch ex As Exception
            _ArenaError = True
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    Private Sub ModelLogic_SimanError(ByVal routineName As String, ByRef msgType As Integer, ByRef msgNum As Integer) Handles m_modelLogic.SimanError
        Try
            Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)

            ' Type 0 sets the error flag, which ends RunSimulation's wait and makes
            ' SetVariableValues and GetOutputVariableValues mark errors too. Type 1 is shown at
            ' most once per SimulationIF instance, because _SimanWarning is only cleared in the
            ' constructor.
            If msgType = 0 Then
                ' That's it - we're done
                MessageBox.Show(rm.GetString("STR_SIMANERROR"), rm.GetString("STR_ERROR"))
                _ArenaError = True
            ElseIf msgType = 1 Then
                ' A warning
                If Not _SimanWarning Then
                    _SimanWarning = True
                    MessageBox.Show(rm.GetString("STR_SIMANWARNING"), rm.GetString("STR_WARNING"))
                End If
            End If

        Catch ex As Exception
            _ArenaError = True
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ' Update the variables from the model
    Private Sub UpdateVariablesFromModel(ByVal model As ProblemDefinition)
        'find all the simulation variables in the problem, that have not been
        'marked for removal and mark them for removal
        Dim variablesNotFound As New Specialized.StringCollection
        ' Variables to delete are gathered first and deleted in a separate pass, so DecisionVars
        ' is not changed while it is being enumerated.
        Dim nonMatchingVariables As New DecisionVariableCollection
        Try
            For Each var As DecisionVariable In _problem.DecisionVars

                'find the matching model variable
                Dim matchingVariable As DecisionVariable = model.FindVariable(var.SimulationVar)

                If matchingVariable Is Nothing Then
                    ' A missing array element is kept when the new model still catalogues its
                    ' array with the same name, type and category. Otherwise it is removed.
                    If var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAYELEMENT Then
                        'may have already asked the user about this array
                        'see if the array has been cataloged
                        If Not ArrayExists(model, var.SimulationVar) Then
                            'mark the variable for removal
                            nonMatchingVariables.Add(var)
                            ' Only included variables are listed to the user. Excluded ones are
                            ' removed silently.
                            If var.Included Then variablesNotFound.Add(var.Name)
                        End If
                    Else
                        'mark the variable for removal
                        nonMatchingVariables.Add(var)
                        If var.Included Then variablesNotFound.Add(var.Name)
                    End If
                Else
                    'problem has variable found in model - copy data from the model to the problem
                    ' Note: copy all data, since OQ vars and output vars may keep references to ArenaInformation
                    var.Name = matchingVariable.Name
                    ' The existing object is updated in place rather than replaced, so anything
                    ' holding a reference to it sees the new data.
                    var.SimulationVar.Copy(matchingVariable.SimulationVar)
                End If
            Next

            'remove the variables marked for removal
            For Each var As DecisionVariable In nonMatchingVariables
                _problem.DeleteVariable(var)
            Next

            'list each missing variable
            If variablesNotFound.Count > 0 Then
                Dim numControls As Integer = 0
                Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)
                Dim msg As String = rm.GetString("STR_MISSINGCONTROL") + vbCrLf
                ' At most 20 names are listed. For example, 25 missing controls show the first-20
                ' notice and 20 names.
                If variablesNotFound.Count > 20 Then
                    msg += rm.GetString("STR_FIRST20") + vbCrLf
                End If
                For Each variableName As String In variablesNotFound
                    msg += "     " + variableName + vbCrLf
                    numControls += 1
                    If numControls >= 20 Then Exit For
                Next

                msg += rm.GetString("STR_CONTINUE")

                If MessageBox.Show(msg, rm.GetString("STR_ERROR"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand) = DialogResult.No Then
                    _problem.LoadFailed = True
                    Return
                End If
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

        'add any new variables that were not in the problem - use a copy operation to get the links set up correctly
        Try
            For Each variable As DecisionVariable In model.DecisionVars
                ' New variables are matched by their simulation variable and added by copying, so
                ' their links to the problem are set up.
                Dim matchingVariable As DecisionVariable = _problem.FindVariable(variable.SimulationVar)
                If matchingVariable Is Nothing Then
                    matchingVariable = _problem.CopyVariable(variable)
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)

        End Try

    End Sub

    'examine the proposed model to see if its array is already in the problem
    Public Function ArrayExists(ByVal model As ProblemDefinition, ByVal arrayElement As SimulationVariable) As Boolean

        Try
            For Each arrayVar As DecisionVariable In model.DecisionVars
                If arrayVar.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY Then
                    If arrayVar.SimulationVar.ControlName = arrayElement.ControlName AndAlso arrayVar.SimulationVar.ControlType = arrayElement.ControlType Then
                        'we found an array with the same name and type (SimVarType or SimDataType)
                        'if the category is blank then fix it.  if categories match then return true
                        If arrayElement.Category.Length = 0 Then
                            arrayElement.Category = arrayVar.SimulationVar.Category
                            Return True
                        ElseIf arrayVar.SimulationVar.Category = arrayElement.Category Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Return False
        End Try

    End Function

    '
    ' Update the variables from the model
    Private Sub UpdateOutputVariablesFromModel(ByVal model As ProblemDefinition)
        'find all the outputs in the problem, that have not been
        'marked for removal and mark them for removal
        Dim variablesNotFound As New Specialized.StringCollection
        Dim nonMatchingOutputVars As New OutputVariableCollection
        Try
            For Each output As OutputVariable In _problem.OutputVars
                'find the matching model output
                Dim matchingOutput As OutputVariable = model.FindOutput(output.SimulationOutput)

                If matchingOutput Is Nothing Then
                    ' A missing array-element output is kept when the new model still catalogues
                    ' its array. Any other missing output is removed.
                    If output.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAYELEMENT Then
                        'may have already asked the user about this array
                        'see if the array has been cataloged
                        If Not ArrayExists(model, output.SimulationOutput) Then
                            'mark the output for removal
                            nonMatchingOutputVars.Add(output)
                            If output.Included Then variablesNotFound.Add(output.Name)
                        End If
                    Else
                        'mark the output for removal
                        nonMatchingOutputVars.Add(output)
                        If output.Included Then variablesNotFound.Add(output.Name)
                    End If
                Else
                    'problem has output found in model - copy data from the model to the problem
                    ' Note: copy all data, since OQ vars and output vars may keep references to ArenaInformation
                    output.Name = matchingOutput.Name
                    output.SimulationOutput.Copy(matchingOutput.SimulationOutput)
                End If
            Next

            'remove the variables marked for removal
            For Each output As OutputVariable In nonMatchingOutputVars
                _problem.DeleteOutputVariable(output)
            Next

            'list each missing output variable
            If variablesNotFound.Count > 0 Then
                Dim numResources As Integer = 0
                Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)
                Dim msg As String = rm.GetString("STR_MISSINGRESOURCE") + vbCrLf
                If variablesNotFound.Count > 20 Then
                    msg += rm.GetString("STR_FIRST20") + vbCrLf
                End If
                For Each variableName As String In variablesNotFound
                    msg += "     " + variableName + vbCrLf
                    numResources += 1
                    If numResources >= 20 Then Exit For
                Next

                msg += rm.GetString("STR_CONTINUE")

                If MessageBox.Show(msg, rm.GetString("STR_ERROR"), MessageBoxButtons.YesNo, MessageBoxIcon.Hand) = DialogResult.No Then
                    _problem.LoadFailed = True
                    Return
                End If
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try

        'add any new variables that were not in the problem - use a copy operation to get the links set up correctly
        Try
            For Each outputVar As OutputVariable In model.OutputVars
                ' New outputs are matched by name here, while the removal pass matches by
                ' simulation output.
                Dim matchingOutput As OutputVariable = _problem.FindOutputVariableByName(outputVar.Name)
                If matchingOutput Is Nothing Then
                    matchingOutput = _problem.CopyOutputVariable(outputVar)
                End If
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)

        End Try

    End Sub

    'examine the proposed model to see if its array is already in the problem
    Public Function ArrayExists(ByVal model As ProblemDefinition, ByVal arrayElement As SimulationOutput) As Boolean

        Try
            For Each arrayVar As OutputVariable In model.OutputVars
                If arrayVar.SimulationOutput.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY Then
                    If arrayVar.SimulationOutput.ResponseName = arrayElement.ResponseName AndAlso arrayVar.SimulationOutput.ResponseType = arrayElement.ResponseType Then
                        'we found an array with the same name and type (count, dstat, tally,OutputStatistic,cstat, VBA array ...)
                        'if the category is blank then fix it.  if categories match then return true
                        If arrayElement.Category.Length = 0 Then
                            arrayElement.Category = arrayVar.SimulationOutput.Category
                            Return True
                        ElseIf arrayVar.SimulationOutput.Category = arrayElement.Category Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Return False
        End Try
    End Function

    ' Arena model methods

    ' Generally ends the simulation and moves to the BUILDING or SIMULATION states
    Private Sub ArenaEnd()
        Try
            Dim terminating As Integer
            Dim arenaState As Arena.smStateType
            arenaState = _oModel.State

            ' If not started, nothing to do here
            If arenaState = Arena.smStateType.smStateReplicationComplete Then
                Return
            End If

            ' In state 4 one Step is issued, then up to 10000 message-pump cycles wait for the
            ' step-done notification. The method returns whether or not that notification arrives.
            If arenaState = Arena.smStateType.smStateInitialized Then
                _EventStepDone = False
                _oModel.Step()
                For terminating = 1 To 10000
                    Application.DoEvents()
                    If _EventStepDone Then
                        Return
                    End If
                Next
            Else

                ' m_oModel is in one of its "final" states - return to clean state
                If arenaState = Arena.smStateType.smStateWarning Or arenaState = Arena.smStateType.smStateError Or arenaState = Arena.smStateType.smStateUserInterrupt Or arenaState = Arena.smStateType.smStateStepComplete Or arenaState = Arena.smStateType.smStateBreakOnTime Or arenaState = Arena.smStateType.smStateBreakOnModule Or arenaState = Arena.smStateType.smStateBreakOnEntity Or arenaState = Arena.smStateType.smStateBreakOnWatch Then
                    Return
                End If

            End If


        Catch ex As Exception
        End Try

    End Sub

    Public Sub WriteValueToModel(ByVal simVar As SimulationVariable, ByVal value As Double)
        Try
            Dim model As Arena.SIMAN = _oModel.SIMAN
            Dim roundedVal As Double = New OQDouble(value).RoundToNPlaces(4)
            If simVar.ControlType = SimulationVariable.SimulationVariableType.RESOURCE Then
                model.InitialResourceCapacityFractional(simVar.SymbolNumber) = roundedVal
                model.ResourceCapacityFractional(simVar.SymbolNumber) = roundedVal
            ElseIf simVar.ControlType = SimulationVariable.SimulationVariableType.VARIABLE Then
                model.InitialVariableArrayValue(simVar.SymbolNumber) = roundedVal
                model.VariableArrayValue(simVar.SymbolNumber) = roundedVal
            End If
            simVar.CurrentValue = roundedVal
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Throw ex
        End Try
    End Sub

    ' Calls OptQuest to initialize the next simulation
    Public Sub SimulationInit()
        Try
            _oModel.QuietMode = True
            ' Quiet and batch mode are set before the start-over. Pausing, the replication limit
            ' of 2 and the run length are applied after it.
            _oModel.BatchMode = True
            ArenaStartOver()
            _oModel.PauseBetweenReplications = True
            _oModel.SIMAN.RunMaximumReplications = 2
            _oModel.SIMAN.RunEndTime = _ArenaLengthofReplication

            'get the symbol numbers of the elements of the array
            For Each var As DecisionVariable In _problem.DecisionVars
                ' Symbol numbers of included array elements are looked up again for each run,
                ' because SetVariableValues writes to the model by symbol number.
                If var.Included AndAlso var.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAYELEMENT Then
                    GetSymbolNumber(var.SimulationVar)
                End If
            Next

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Dim rm As New Resources.ResourceManager(MYSTRINGS, Me.GetType().Assembly)
            MessageBox.Show(rm.GetString("STR_INITRUNERR"), rm.GetString("STR_ERROR"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Throw ex
        End Try
    End Sub

    Public Sub GetSymbolNumber(ByVal simVar As SimulationVariable)
        Try
            ' Dim1 and Dim2 both at -1 mean the variable has no index, and its symbol number is
            ' left unchanged. A one-dimensional element passes 0 as the second index.
            If simVar.Dim1 = -1 AndAlso simVar.Dim2 = -1 Then
                Return
            End If
            Dim symbolNum As Integer
            If simVar.Dim2 = -1 Then
                symbolNum = Me._oModel.SIMAN.SymbolNumber(simVar.ControlName, simVar.Dim1, 0)
            Else
                symbolNum = Me._oModel.SIMAN.SymbolNumber(simVar.ControlName, simVar.Dim1, simVar.Dim2)
            End If
            simVar.SymbolNumber = symbolNum

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            Throw ex
        End Try
    End Sub

End Class
