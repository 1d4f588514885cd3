' Holds one optimization objective: a name, description and expression text, plus flags for
' validity, linearity, direction and whether it is active. The Name, Description, Expression,
' Active and Maximize setters raise Modified only when the value actually changes. Modified and
' NewObjective are excluded from XML serialization. The copy constructor and SetEqual let a
' snapshot be taken and later written back over a live objective, which is how undo restores it in
' place.
Imports System.Resources
Imports System.Xml.Serialization

Public Class Objective

    Protected m_Name As String
    Protected m_Descr As String
    Protected m_Expression As String
    Protected m_ValidExpression As Boolean
    Protected m_LinearExpression As Boolean
    Protected m_Maximize As Boolean
    Protected m_Active As Boolean
    Protected m_Modified As Boolean
    Protected m_New As Boolean

    ''' <summary>
    ''' Base name of the resource set that holds the default name; because the property is
    ''' overridable, a derived class can supply its own resource set.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ObjectiveStrings"
        End Get
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' Assigning the same value, such as an unchanged name from an editor, leaves Modified
            ' untouched.
            If Not m_Name.Equals(Value) Then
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
            If Not m_Descr.Equals(Value) Then
                m_Descr = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property Expression() As String
        Get
            Return m_Expression
        End Get
        Set(ByVal Value As String)
            If Not m_Expression.Equals(Value) Then
                m_Expression = Value
                m_Modified = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the validity and linearity flags never marks the objective as modified.
    ''' </summary>
    Public Property ValidExpression() As Boolean
        Get
            Return m_ValidExpression
        End Get
        Set(ByVal Value As Boolean)
            m_ValidExpression = Value
        End Set
    End Property


    Public Property LinearExpression() As Boolean
        Get
            Return m_LinearExpression
        End Get
        Set(ByVal Value As Boolean)
            m_LinearExpression = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return m_Active
        End Get
        Set(ByVal Value As Boolean)
            If m_Active <> Value Then
                m_Active = Value
                m_Modified = True
            End If
        End Set
    End Property

    Public Property Maximize() As Boolean
        Get
            Return m_Maximize
        End Get
        Set(ByVal Value As Boolean)
            If m_Maximize <> Value Then
                m_Maximize = Value
                m_Modified = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this flag out of XML output, so a deserialized objective starts with
    ''' Modified False.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Modified() As Boolean
        Get
            Return m_Modified
        End Get
        Set(ByVal Value As Boolean)
            m_Modified = Value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property NewObjective() As Boolean
        Get
            Return m_New
        End Get
        Set(ByVal Value As Boolean)
            m_New = Value
        End Set
    End Property

    Public Sub New()
        ' The default name comes from the resource set for the current UI culture, found in the
        ' assembly of the runtime type, which may be a derived class.
        Dim rm As New ResourceManager(MyStrings, [GetType]().Assembly)
        m_Name = rm.GetString("STR_DEFAULTNAME")
        m_Descr = ""
        m_Expression = ""
        m_ValidExpression = True
        m_LinearExpression = True
        m_Active = True
        m_Modified = False
        m_Maximize = True
        m_New = False
    End Sub

    ''' <summary>
    ''' Copy constructor: every field is filled through SetEqual, and NewObjective stays at its
    ''' default of False.
    ''' </summary>
    Public Sub New(ByVal original As Objective)
        SetEqual(original)
    End Sub

    ''' <summary>
    ''' Copies every persisted field and the Modified flag from original, but not NewObjective, so
    ''' the target keeps its own value for that flag.
    ''' </summary>
    Public Sub SetEqual(ByVal original As Objective)
        m_Name = original.Name
        m_Descr = original.Description
        m_Expression = original.Expression
        m_ValidExpression = original.ValidExpression
        m_LinearExpression = original.LinearExpression
        m_Active = original.Active
        m_Modified = original.Modified
        m_Maximize = original.Maximize
    End Sub

End Class
