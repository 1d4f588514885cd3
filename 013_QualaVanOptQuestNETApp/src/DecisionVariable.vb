Imports com.qualavan.optquest
Imports System.Resources
Imports System.Xml.Serialization

''' <summary>
''' A control of the model that the optimization may change: its type, bounds, step and suggested
''' value. Modified is set by the setters only on a real change.
''' </summary>
Public Class DecisionVariable

    ''' <summary>
    ''' The numbers are fixed explicitly. TypeAsText gives each value its own text, and any other
    ''' value reads as continuous.
    ''' </summary>
    Public Enum VariableType
        VARCONTINUOUS = 0
        VARDISCRETE = 1
        VARINTEGER = 2
        VARBINARY = 3
        VARDESIGN = 4
        VARPERMUTATION = 5
    End Enum

    Protected m_Name As String = ""
    Protected m_Descr As String = ""
    Protected m_Type As VariableType = VariableType.VARCONTINUOUS
    Protected m_LowerBound As Double
    Protected m_UpperBound As Double
    Protected m_SuggestedValue As Double
    ''' <summary>
    ''' Defaults to a step of 1. Only discrete and design types show the step as text.
    ''' </summary>
    Protected m_DiscreteStepSize As Double = 1
    Protected m_Included As Boolean
    Protected m_Modified As Boolean
    ''' <summary>
    ''' Plain setter: changing the ID does not mark the variable modified.
    ''' </summary>
    Protected m_VarID As Long
    ''' <summary>
    ''' Starts valid. XmlIgnore keeps it out of the saved XML, so a loaded variable starts valid
    ''' again.
    ''' </summary>
    Protected m_Valid As Boolean = True
    ''' <summary>
    ''' Each instance starts with its own SimulationVariable. SetEqual replaces it with one built
    ''' from the original's.
    ''' </summary>
    Protected m_SimulationVar As SimulationVariable = New SimulationVariable()
    ''' <summary>
    ''' The engine's variable. It is not serialized and not taken over by SetEqual.
    ''' </summary>
    Protected m_OptQuestVar As COptQuestVariable

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.DecisionVariableStrings"
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' SetEqual leaves m_OptQuestVar alone, so a copy has no engine variable and is not tied to the
    ''' original's.
    ''' </summary>
    Public Sub New(ByVal original As DecisionVariable)
        SetEqual(original)
        m_OptQuestVar = Nothing
    End Sub

    ''' <summary>
    ''' Copies every value of original, its ID and its simulation control included.
    ''' </summary>
    Public Sub SetEqual(ByVal original As DecisionVariable)
        m_Name = original.m_Name
        m_Descr = original.m_Descr
        m_Type = original.m_Type
        m_LowerBound = original.m_LowerBound
        m_UpperBound = original.m_UpperBound
        m_SuggestedValue = original.m_SuggestedValue
        m_DiscreteStepSize = original.m_DiscreteStepSize
        m_Included = original.m_Included
        ' Modified is copied too, so a copy of a changed variable also reads as changed.
        m_Modified = original.m_Modified
        m_VarID = original.m_VarID
        m_Valid = original.m_Valid
        m_SimulationVar = New SimulationVariable(original.m_SimulationVar)
    End Sub

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' The shared String.Equals also compares Nothing without throwing. Setting "X" over
            ' "X" leaves Modified as it was.
            If Not String.Equals(m_Name, Value) Then
                m_Name = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Descr
        End Get
        Set(ByVal Value As String)
            If Not String.Equals(m_Descr, Value) Then
                m_Descr = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property Type() As VariableType
        Get
            Return m_Type
        End Get
        Set(ByVal Value As VariableType)
            If m_Type <> Value Then
                m_Type = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property LowerBound() As Double
        Get
            Return m_LowerBound
        End Get
        Set(ByVal Value As Double)
            ' Exact comparison of doubles: setting 2.0 over 2.0 changes nothing. Assigning NaN
            ' always counts as a change, because NaN <> NaN is True.
            If m_LowerBound <> Value Then
                m_LowerBound = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property UpperBound() As Double
        Get
            Return m_UpperBound
        End Get
        Set(ByVal Value As Double)
            If m_UpperBound <> Value Then
                m_UpperBound = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property SuggestedValue() As Double
        Get
            Return m_SuggestedValue
        End Get
        Set(ByVal Value As Double)
            If m_SuggestedValue <> Value Then
                m_SuggestedValue = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property DiscreteStepSize() As Double
        Get
            Return m_DiscreteStepSize
        End Get
        Set(ByVal Value As Double)
            If m_DiscreteStepSize <> Value Then
                m_DiscreteStepSize = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property Included() As Boolean
        Get
            Return m_Included
        End Get
        Set(ByVal Value As Boolean)
            ' Including or excluding the variable counts as a modification like any value change.
            If m_Included <> Value Then
                m_Included = Value
                m_Modified = True
            End If
        End Set
    End Property

    <XmlIgnore()> Public Property Modified() As Boolean
        Get
            Return m_Modified
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the value setters, this assigns directly, so it can also clear the flag.
            m_Modified = Value
        End Set
    End Property

    Public Property VarID() As Long
        Get
            Return m_VarID
        End Get
        Set(ByVal Value As Long)
            m_VarID = Value
        End Set
    End Property

    Public Property SimulationVar() As SimulationVariable
        Get
            Return m_SimulationVar
        End Get
        Set(ByVal Value As SimulationVariable)
            ' Replaces the reference without setting Modified.
            m_SimulationVar = Value
        End Set
    End Property

    <XmlIgnore()> Public Property OptQuestVar() As COptQuestVariable
        Get
            Return m_OptQuestVar
        End Get
        Set(ByVal Value As COptQuestVariable)
            ' Replaces the reference without setting Modified.
            m_OptQuestVar = Value
        End Set
    End Property

    ''' <summary>
    ''' Whole arrays are never included, only their elements or single values.
    ''' </summary>
    Public ReadOnly Property AllowInclude() As Boolean
        Get
            ' A variable with no simulation control may always be included. Otherwise the
            ' simulation control decides.
            Return m_SimulationVar Is Nothing OrElse m_SimulationVar.AllowInclude
        End Get
    End Property

    ''' <summary>
    ''' Set by the variable editor from its checks of the bounds, step and suggested value.
    ''' </summary>
    <XmlIgnore()> Public Property Valid() As Boolean
        Get
            Return m_Valid
        End Get
        Set(ByVal Value As Boolean)
            m_Valid = Value
        End Set
    End Property

    Public ReadOnly Property BracketedName() As String
        Get
            ' For the name Speed this gives "[Speed]", the form inserted into constraint
            ' expressions.
            Return "[" & m_Name & "]"
        End Get
    End Property

    Public ReadOnly Property NodeLabel() As String
        Get
            ' Falls back to the plain name when there is no simulation control.
            If m_SimulationVar Is Nothing Then Return m_Name
            Return m_SimulationVar.NodeLabel
        End Get
    End Property

    Public ReadOnly Property TypeAsText() As String
        Get
            ' A new ResourceManager is made on each read, so the text follows MyStrings, which a
            ' subclass may override.
            Dim rm As New ResourceManager(MyStrings, Me.GetType().Assembly)
            Select Case m_Type
                Case VariableType.VARDISCRETE
                    Return rm.GetString("STR_DISCRETE")
                Case VariableType.VARINTEGER
                    Return rm.GetString("STR_INTEGER")
                Case VariableType.VARBINARY
                    Return rm.GetString("STR_BINARY")
                Case VariableType.VARDESIGN
                    Return rm.GetString("STR_DESIGN")
                Case VariableType.VARPERMUTATION
                    Return rm.GetString("STR_PERMUTATION")
                ' Covers VARCONTINUOUS and any value outside the enum.
                Case Else
                    Return rm.GetString("STR_CONTINUOUS")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The step as text, empty for types that have none.
    ''' </summary>
    Public ReadOnly Property DiscreteStepSizeAsText() As String
        Get
            ' For a discrete step of 0.5 this gives "0.5" in the current culture's format.
            ' Integer, binary, continuous and permutation types give "".
            If m_Type = VariableType.VARDISCRETE OrElse m_Type = VariableType.VARDESIGN Then
                Return m_DiscreteStepSize.ToString()
            End If
            Return ""
        End Get
    End Property
End Class
