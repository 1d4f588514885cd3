' Holds one optimization constraint's editable text and flags, plus a typed list of such
' constraints. Only the Name, Description, Expression and Included setters raise the modified
' flag, and only when the value really changes. XmlIgnore keeps VaryingBounds, NewConstraint,
' Modified and the engine object out of XML, so serialization stores the name, description,
' expression, validity, linearity and inclusion. The collection's CollectionBase hooks refuse any
' element whose runtime type is not exactly Constraint.
Option Explicit On 
Option Strict On

Imports com.qualavan.optquest
Imports System.Resources
Imports System.Xml.Serialization

Public Class Constraint

    Protected m_Name As String
    Protected m_Descr As String
    Protected m_Expression As String
    Protected m_ValidExpression As Boolean
    Protected m_LinearExpression As Boolean
    Protected m_VaryingBounds As Boolean
    Protected m_Included As Boolean
    ''' <summary>
    ''' Dirty flag that is raised by the tracked setters and cleared only through the Modified
    ''' property.
    ''' </summary>
    Protected m_Modified As Boolean
    Protected m_New As Boolean
    ''' <summary>
    ''' Engine-side constraint object; it is neither serialized nor copied by SetEqual.
    ''' </summary>
    Protected m_OptQuestConstraint As com.qualavan.optquest.COptQuestStringConstraint

    ''' <summary>
    ''' Base name of the resource set that the constructor reads the default name from. Derived
    ''' classes can override it to point at their own resources.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ConstraintStrings"
        End Get
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks the constraint modified, so setting "C1" on a constraint
            ' already named "C1" leaves Modified False. When XmlSerializer restores a saved name
            ' through this setter, the name differs from the resource default, so Modified comes
            ' back True.
            If (Not m_Name.Equals(Value)) Then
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
            If (Not m_Descr.Equals(Value)) Then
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
            If (Not m_Expression.Equals(Value)) Then
                m_Expression = Value
                m_Modified = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the text setters, ValidExpression and LinearExpression never touch the modified flag.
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

    <XmlIgnore()> Public Property VaryingBounds() As Boolean
        Get
            Return m_VaryingBounds
        End Get
        Set(ByVal Value As Boolean)
            m_VaryingBounds = Value
        End Set
    End Property

    Public Property Included() As Boolean
        Get
            Return m_Included
        End Get
        Set(ByVal Value As Boolean)
            ' Boolean comparison, so toggling inclusion marks the constraint modified only when
            ' the state actually flips.
            If (m_Included <> Value) Then
                m_Included = Value
                m_Modified = True
            End If
        End Set
    End Property

    <XmlIgnore()> Public Property NewConstraint() As Boolean
        Get
            Return m_New
        End Get
        Set(ByVal Value As Boolean)
            m_New = Value
        End Set
    End Property

    <XmlIgnore()> Public Property OptQuestConstraint() As com.qualavan.optquest.COptQuestStringConstraint
        Get
            Return m_OptQuestConstraint
        End Get
        Set(ByVal Value As COptQuestStringConstraint)
            m_OptQuestConstraint = Value
        End Set
    End Property

    <XmlIgnore()> Public Property Modified() As Boolean
        Get
            Return m_Modified
        End Get
        Set(ByVal Value As Boolean)
            m_Modified = Value
        End Set
    End Property

    Public Enum ConstraintOperatorType
        LT
        LE
        EQ
        GE
        GT
        UNKNOWN
    End Enum

    Public Sub New()
        ' Looks up strings in the assembly of the runtime type, so a subclass's resources are
        ' found next to the subclass.
        Dim rm As New ResourceManager(MyStrings, Reflection.Assembly.GetAssembly(Me.GetType()))
        m_Name = rm.GetString("STR_DEFAULTNAME")
        m_Descr = ""
        m_Expression = ""
        ' A fresh constraint with an empty expression starts out marked valid, linear and
        ' included, with fixed bounds.
        m_ValidExpression = True
        m_LinearExpression = True
        m_VaryingBounds = False
        m_Included = True
        m_Modified = False
        m_New = False
    End Sub

    ''' <summary>
    ''' Copy constructor skips the resource lookup entirely; every copied field comes from the
    ''' original.
    ''' </summary>
    Public Sub New(ByVal original As Constraint)
        SetEqual(original)
    End Sub

    ''' <summary>
    ''' Writes the fields directly, so the original's Modified value is copied rather than raised by
    ''' the setters. NewConstraint and the engine object are not copied, so a new copy has False and
    ''' Nothing for them.
    ''' </summary>
    Public Sub SetEqual(ByVal original As Constraint)
        m_Name = original.Name
        m_Descr = original.Description
        m_Expression = original.Expression
        m_ValidExpression = original.ValidExpression
        m_LinearExpression = original.LinearExpression
        m_VaryingBounds = original.VaryingBounds
        m_Included = original.Included
        m_Modified = original.Modified
    End Sub

End Class

''' <summary>
''' Typed wrapper over CollectionBase that casts on read and forwards everything else to the inner
''' list.
''' </summary>
Public Class ConstraintCollection
    Inherits CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Property Item(ByVal index As Integer) As Constraint
        Get
            Return CType(MyBase.List(index), Constraint)
        End Get
        Set(ByVal Value As Constraint)
            MyBase.List(index) = Value
        End Set
    End Property

    Public Function Add(ByVal value As Constraint) As Integer
        Return MyBase.List.Add(value)
    End Function

    ''' <summary>
    ''' Constraint does not override Equals, so matching is by reference. A copy made with
    ''' New(original) is not found by IndexOf or Contains.
    ''' </summary>
    Public Function IndexOf(ByVal value As Constraint) As Integer
        Return MyBase.List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Constraint)
        MyBase.List.Insert(index, value)
    End Sub

    ''' <summary>
    ''' CollectionBase throws ArgumentException if the reference is not in the list.
    ''' </summary>
    Public Sub Remove(ByVal value As Constraint)
        MyBase.List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As Constraint) As Boolean
        Return MyBase.List.Contains(value)
    End Function

    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
        ' Exact type equality is used here, so an instance of a class derived from Constraint is
        ' refused even though the message mentions deriving.
        If (Not value.GetType().Equals(GetType(Constraint))) Then
            Throw New ArgumentException("value must derive from type Constraint.", "value")
        End If
    End Sub

    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
        If (Not value.GetType().Equals(GetType(Constraint))) Then
            Throw New ArgumentException("value must derive from type Constraint.", "value")
        End If
    End Sub

    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
        If (Not newValue.GetType().Equals(GetType(Constraint))) Then
            Throw New ArgumentException("newValue must derive from type Constraint.", "newValue")
        End If
    End Sub

    ''' <summary>
    ''' CollectionBase calls this before inserts, sets and removes, so every list change passes this
    ''' check as well as its specific hook.
    ''' </summary>
    Protected Overrides Sub OnValidate(ByVal value As [Object])
        If (Not value.GetType().Equals(GetType(Constraint))) Then
            Throw New ArgumentException("value must derive from type Constraint.", "value")
        End If
    End Sub

End Class
