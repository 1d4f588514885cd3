Imports com.qualavan.optquest
Imports System.Xml.Serialization

''' <summary>
''' A response of the model that the optimization reads after each run. Modified is set by the
''' setters only on a real change.
''' </summary>
Public Class OutputVariable

    Protected m_Name As String = ""
    Protected m_Included As Boolean
    Protected m_Modified As Boolean
    ''' <summary>
    ''' Each new instance gets its own SimulationOutput, so BracketedName and NodeLabel have an
    ''' object to read unless the setter assigns Nothing.
    ''' </summary>
    Protected m_SimulationOutput As SimulationOutput = New SimulationOutput()
    Protected m_OptQuestVar As COptQuestVariable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' OptQuestVar is not copied, so the copy has no optimizer variable until one is assigned.
    ''' </summary>
    Public Sub New(ByVal original As OutputVariable)
        m_Name = original.m_Name
        m_Included = original.m_Included
        m_Modified = original.m_Modified
        m_SimulationOutput = original.m_SimulationOutput
    End Sub

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' The two-argument String.Equals compares ordinally, so assigning "Cost" over "Cost"
            ' leaves Modified untouched, while assigning "cost" sets it.
            If Not String.Equals(m_Name, Value) Then
                m_Name = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property Included() As Boolean
        Get
            Return m_Included
        End Get
        Set(ByVal Value As Boolean)
            If m_Included <> Value Then
                m_Included = Value
                m_Modified = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Modified is not saved. XmlSerializer assigns Name and Included through their setters, so a
    ''' loaded response whose name differs from "" comes back with Modified True.
    ''' </summary>
    <XmlIgnore()> Public Property Modified() As Boolean
        Get
            Return m_Modified
        End Get
        Set(ByVal Value As Boolean)
            m_Modified = Value
        End Set
    End Property

    Public Property SimulationOutput() As SimulationOutput
        Get
            Return m_SimulationOutput
        End Get
        Set(ByVal Value As SimulationOutput)
            m_SimulationOutput = Value
        End Set
    End Property

    ''' <summary>
    ''' The optimizer's variable is not saved in the study file, so it must be assigned again after
    ''' loading.
    ''' </summary>
    <XmlIgnore()> Public Property OptQuestVar() As COptQuestVariable
        Get
            Return m_OptQuestVar
        End Get
        Set(ByVal Value As COptQuestVariable)
            m_OptQuestVar = Value
        End Set
    End Property

    Public ReadOnly Property BracketedName() As String
        Get
            Return m_SimulationOutput.BracketedName
        End Get
    End Property

    Public ReadOnly Property NodeLabel() As String
        Get
            Return m_SimulationOutput.NodeLabel
        End Get
    End Property
End Class
