''' <summary>
''' Holds the settings for an optimization run (stopping rules, solution log path and replication
''' error control), with defaults set by field initializers and the constructor. Most setters store
''' a value only when it differs from the current one and then raise the shared Modified flag, so a
''' caller can tell whether anything changed since it last cleared that flag. Valid and
''' RunSuggestedSolutions are stored without touching the flag. The constructor reads the log file
''' name from a resource table named by the overridable MyStrings.
''' </summary>
Public Class Options

	Private _Modified As Boolean = False
	Private _Valid As Boolean = True

	''' <summary>
	''' XmlSerializer fills the other properties through their setters, so a deserialized object
	''' whose values differ from the defaults comes back with Modified already True unless the
	''' caller resets it.
	''' </summary>
	<Xml.Serialization.XmlIgnore()> _
	Public Property Modified() As Boolean
		Get
			Return _Modified
		End Get
		Set(ByVal Value As Boolean)
			_Modified = Value
		End Set
	End Property

	Public Property Valid() As Boolean
		Get
			Return _Valid
		End Get
		Set(ByVal Value As Boolean)
			_Valid = Value
		End Set
	End Property

#Region " Termination Properties "

	Private _AutoStop As Boolean = True
	Public Property AutoStop() As Boolean
		Get
			Return _AutoStop
		End Get
		Set(ByVal Value As Boolean)
			' Assigning the current value again leaves Modified untouched; only a real change
			' marks the options as modified.
			If _AutoStop <> Value Then
				_AutoStop = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _ManualStop As Boolean = False
	Public Property ManualStop() As Boolean
		Get
			Return _ManualStop
		End Get
		Set(ByVal Value As Boolean)
			If _ManualStop <> Value Then
				_ManualStop = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _IterationCountStop As Boolean = False
	Public Property IterationCountStop() As Boolean
		Get
			Return _IterationCountStop
		End Get
		Set(ByVal Value As Boolean)
			If _IterationCountStop <> Value Then
				_IterationCountStop = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _NumIterations As Integer = 100
	Public Property NumIterations() As Integer
		Get
			Return _NumIterations
		End Get
		Set(ByVal Value As Integer)
			' No range check is made, so zero or negative counts are stored as given.
			If _NumIterations <> Value Then
				_NumIterations = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _Tolerance As Double = DefaultTolerance
	Public Property Tolerance() As Double
		Get
			Return _Tolerance
		End Get
		Set(ByVal Value As Double)
			' Doubles are compared exactly, so even a tiny difference such as 0.0001 versus
			' 0.00010001 counts as a change.
			If _Tolerance <> Value Then
				_Tolerance = Value
				_Modified = True
			End If
		End Set
	End Property
	''' <summary>
	''' Read by the _Tolerance initializer during construction; it is not Overridable, so subclasses
	''' cannot change this default.
	''' </summary>
	Protected ReadOnly Property DefaultTolerance() As Double
		Get
			Return 0.0001
		End Get
	End Property

#End Region

#Region " Solution Log Properties "

	Private _SolutionsLogFile As String
	Public Property SolutionLogFilePath() As String
		Get
			Return _SolutionsLogFile
		End Get
		Set(ByVal Value As String)
			' The shared comparison accepts a Nothing path on either side.
			' Assigning Nothing counts as a change.
			If Not String.Equals(_SolutionsLogFile, Value) Then
				_SolutionsLogFile = Value
				_Modified = True
			End If
		End Set
	End Property

#End Region

	Private _RunSuggestedSolutions As Boolean = False
	Public Property RunSuggestedSolutions() As Boolean
		Get
			Return _RunSuggestedSolutions
		End Get
		Set(ByVal Value As Boolean)
			' Unlike its neighbours, this setter never raises Modified, so toggling it alone
			' leaves the options looking unchanged.
			_RunSuggestedSolutions = Value
		End Set
	End Property

#Region " Error Control Properties "
	Public Enum ErrorControlType
		NONE
		FIXEDREPLICATIONS
		VARYREPLICATIONS
	End Enum

	Private _ErrorControl As ErrorControlType
	Public Property ErrorControl() As ErrorControlType
		Get
			Return _ErrorControl
		End Get
		Set(ByVal Value As ErrorControlType)
			If _ErrorControl <> Value Then
				_ErrorControl = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _NumFixedReps As Integer
	Public Property NumFixedReplications() As Integer
		Get
			Return _NumFixedReps
		End Get
		Set(ByVal Value As Integer)
			If _NumFixedReps <> Value Then
				_NumFixedReps = Value
				_Modified = True
			End If
		End Set
	End Property


	Private _MinVaryReps As Integer
	Public Property NumMinimumReplications() As Integer
		Get
			Return _MinVaryReps
		End Get
		Set(ByVal Value As Integer)
			If _MinVaryReps <> Value Then
				_MinVaryReps = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _MaxVaryReps As Integer
	''' <summary>
	''' Nothing here or in NumMinimumReplications checks that the minimum stays at or below the
	''' maximum.
	''' </summary>
	Public Property NumMaximumReplications() As Integer
		Get
			Return _MaxVaryReps
		End Get
		Set(ByVal Value As Integer)
			If _MaxVaryReps <> Value Then
				_MaxVaryReps = Value
				_Modified = True
			End If
		End Set
	End Property

	''' <summary>
	''' Numbering starts at 1, so the members run 1 to 6 and PCT95 is 3; the value 0 names no
	''' member.
	''' </summary>
	Public Enum ConfidenceLevelType
		PCT80 = 1
		PCT90
		PCT95
		PCT98
		PCT99
		PCT100
	End Enum

	Private _ConfidenceLevelPct As ConfidenceLevelType
	Public Property ConfidenceLevelPercent() As ConfidenceLevelType
		Get
			Return _ConfidenceLevelPct
		End Get
		Set(ByVal Value As ConfidenceLevelType)
			If _ConfidenceLevelPct <> Value Then
				_ConfidenceLevelPct = Value
				_Modified = True
			End If
		End Set
	End Property

	Private _ConfidenceErrorPct As Double
	Public Property ConfidenctErrorPct() As Double
		Get
			Return _ConfidenceErrorPct
		End Get
		Set(ByVal Value As Double)
			If _ConfidenceErrorPct <> Value Then
				_ConfidenceErrorPct = Value
				_Modified = True
			End If
		End Set
	End Property

#End Region


	''' <summary>
	''' ResourceManager looks this base name up in the assembly of the runtime type, so a subclass
	''' in another assembly must override it to find its own strings.
	''' </summary>
	Protected Overridable ReadOnly Property MyStrings() As String
		Get
			Return "Qualavan.OptQuestNETApp.OptionsStrings"
		End Get
	End Property

	Public Sub New()
		Dim strLogFile As String
		Dim resmgr As New Resources.ResourceManager(MyStrings, Me.GetType().Assembly)

		strLogFile = IO.Path.GetTempPath + resmgr.GetString("STR_LOGFILE")
		' Joins the Personal folder and the resource file name with a backslash; if STR_LOGFILE is
		' missing, GetString returns Nothing and the path ends at the separator.
		strLogFile = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" + resmgr.GetString("STR_LOGFILE")
		' Fields are assigned directly rather than through the setters, so a new instance starts
		' with Modified False.
		_SolutionsLogFile = strLogFile
		_ErrorControl = ErrorControlType.FIXEDREPLICATIONS
		_NumFixedReps = 3
		_MinVaryReps = 3
		_MaxVaryReps = 6
		_ConfidenceLevelPct = ConfidenceLevelType.PCT95
		_ConfidenceErrorPct = 0.1
	End Sub
End Class
