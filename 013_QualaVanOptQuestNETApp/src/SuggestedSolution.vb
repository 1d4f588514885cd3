' Defines a suggested solution for an optimization run, which holds one value per decision
' variable, and a strongly typed list of such solutions. Values live in a SuggestedValueCollection
' keyed by variable ID, and each ID is checked against a shared DecisionVariableCollection.
' GetValue and SetValue append an entry for any variable ID not yet in the list, so lookups can
' grow a solution. ValidBounds checks the stored values against each included variable's bounds
' and type and records the outcome in Valid. The Modified flags track edits, and the variable list
' and the new-solution flag are kept out of XML.
Option Strict On
Option Explicit On 

Imports QualaVan.OptQuest.Interop
Imports QualaVan.OptQuestNET
Imports System.Xml.Serialization
Imports System.Resources

''' <summary>
''' List of solutions built on CollectionBase, whose hooks below reject any item that is not a
''' SuggestedSolution before it is stored, replaced or removed.
''' </summary>
Public Class SuggesetedSolutionCollection
    Inherits CollectionBase

    '------------------------Methods----------------------------------------
    Default Public Property Item(ByVal index As Integer) As SuggestedSolution
        Get
            Return CType(Me.List(index), SuggestedSolution)
        End Get
        Set(ByVal Value As SuggestedSolution)
            Me.List(index) = Value
        End Set
    End Property

    Public Function Add(ByVal value As SuggestedSolution) As Integer
        Return Me.List.Add(value)
    End Function

    Public Function IndexOf(ByVal value As SuggestedSolution) As Integer
        Return Me.List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As SuggestedSolution)
        Me.List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As SuggestedSolution)
        Me.List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As SuggestedSolution) As Boolean
        Return Me.List.Contains(value)
    End Function

    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        ' The runtime type must be exactly SuggestedSolution for the item to pass.
        If Not (value.GetType() Is GetType(SuggestedSolution)) Then
            Throw New ArgumentException("value must derive from type SuggestedSolution.", "value")
        End If
    End Sub

    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
        If Not (value.GetType() Is GetType(SuggestedSolution)) Then
            Throw New ArgumentException("value must derive from type SuggestedSolution.", "value")
        End If
    End Sub

    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)

        If Not (newValue.GetType() Is GetType(SuggestedSolution)) Then
            Throw New ArgumentException("newValue must derive from type SuggestedSolution.", "newValue")
        End If
    End Sub

    Protected Overrides Sub OnValidate(ByVal value As Object)
        If Not (value.GetType() Is GetType(SuggestedSolution)) Then
            Throw New ArgumentException("value must derive from type SuggestedSolution.", _
                "value")
        End If
    End Sub


End Class

Public Class SuggestedSolution
    Protected m_Name As String
    Protected m_included As Boolean
    Protected m_Modified As Boolean
    Protected m_valid As Boolean
    Protected m_New As Boolean
    ''' <summary>
    ''' FEASIBLE is 0, so INFEASIBLE through BADCONSTRAINT take 1 to 4 in order. Every constructor
    ''' that does not copy from another solution starts at NOTCHECKED.
    ''' </summary>
    Public Enum ConstraintFeasibleType
        FEASIBLE = 0
        INFEASIBLE
        UNDETERMINED
        NOTCHECKED
        BADCONSTRAINT
    End Enum
    Protected m_constraintFeasible As ConstraintFeasibleType
    Protected m_suggestedValues As SuggestedValueCollection
    Protected m_decVars As DecisionVariableCollection
#Region "Properties"
    ''' <summary>
    ''' Base name of the string resources that the constructors load the default name from. It is
    ''' overridable, so a derived class can point the constructors at its own resource set.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.SuggestedSolutionStrings"
        End Get
    End Property
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            ' The flag is raised only when the name actually changes, so assigning the same name
            ' leaves Modified alone.
            If (Me.m_Name.Equals(Value) = False) Then
                m_Name = Value
                m_Modified = True
            End If
        End Set
    End Property


    Public Property Included() As Boolean
        Get
            Return m_included
        End Get
        Set(ByVal Value As Boolean)
            If m_included <> Value Then
                m_included = Value
                Me.m_Modified = True
            End If
        End Set
    End Property
    Public Property Valid() As Boolean
        Get
            Return m_valid
        End Get
        Set(ByVal Value As Boolean)
            m_valid = Value
        End Set
    End Property
    ''' <summary>
    ''' Excluded from XML, like Modified and DecVars, so these are not restored when a solution is
    ''' deserialized.
    ''' </summary>
    <XmlIgnore()> _
Public Property NewSolution() As Boolean
        Get
            Return m_New
        End Get
        Set(ByVal Value As Boolean)
            m_New = Value
        End Set
    End Property
    Public Property SuggestedValues() As SuggestedValueCollection
        Get
            Return m_suggestedValues
        End Get
        Set(ByVal Value As SuggestedValueCollection)
            m_suggestedValues = Value
        End Set
    End Property
    Public Property ConstraintFeasible() As ConstraintFeasibleType
        Get
            Return m_constraintFeasible
        End Get
        Set(ByVal Value As ConstraintFeasibleType)
            m_constraintFeasible = Value
        End Set
    End Property

    <XmlIgnore()> _
Public Property Modified() As Boolean
        Get
            ' A solution counts as modified if its own flag is set or any one of its values
            ' reports Modified. Setting this property changes only the solution's own flag and
            ' leaves the value flags as they are.
            If m_Modified = True Then
                Return True
            End If
            Dim theVal As SuggestedValue
            For Each theVal In m_suggestedValues
                If theVal.Modified = True Then
                    Return True
                End If
            Next
            Return False
        End Get
        Set(ByVal Value As Boolean)
            m_Modified = Value
        End Set
    End Property
    <XmlIgnore()> _
Public Property DecVars() As DecisionVariableCollection
        Get
            Return m_decVars
        End Get
        Set(ByVal Value As DecisionVariableCollection)
            m_decVars = Value
        End Set
    End Property
#End Region
#Region "Public Methods"

    Public Sub New()
        Dim rm As ResourceManager
        rm = New ResourceManager(MyStrings, Me.GetType().Assembly)
        m_Name = rm.GetString("STR_DEFAULTNAME")
        ' DecVars stays Nothing until a caller assigns it; GetValue, ValidBounds and GetVarByID
        ' all iterate over it.
        m_decVars = Nothing
        m_included = True
        m_valid = False
        m_Modified = False
        m_constraintFeasible = ConstraintFeasibleType.NOTCHECKED
        m_suggestedValues = New SuggestedValueCollection
    End Sub
    Public Sub New(ByVal varList As DecisionVariableCollection)
        Dim rm As ResourceManager
        rm = New ResourceManager(MyStrings, Me.GetType().Assembly)
        m_Name = rm.GetString("STR_DEFAULTNAME")
        m_decVars = varList
        m_included = True
        m_valid = False
        m_Modified = False
        m_constraintFeasible = ConstraintFeasibleType.NOTCHECKED
        m_suggestedValues = New SuggestedValueCollection
    End Sub
    ''' <summary>
    ''' Copy constructor. The variable collection is shared by reference, while each value is
    ''' rebuilt through SuggestedValue's own copy constructor into a new list. Modified is read
    ''' through the property, so a change in any one value makes the copy start out modified.
    ''' </summary>
    Public Sub New(ByVal original As SuggestedSolution)
        m_Name = original.Name
        m_decVars = original.m_decVars
        m_included = original.Included
        m_valid = original.Valid
        m_Modified = original.Modified
        m_constraintFeasible = original.ConstraintFeasible
        m_suggestedValues = New SuggestedValueCollection
        Dim theVal, origVal As SuggestedValue
        For Each origVal In original.SuggestedValues
            theVal = New SuggestedValue(origVal)
            m_suggestedValues.Add(theVal)
        Next
    End Sub
    ' the ID's of the decisionVariableCollection of the original and new MUST be identical
    Public Sub SetEqual(ByVal original As SuggestedSolution)
        m_Name = original.Name
        m_included = original.Included
        m_valid = original.Valid
        m_Modified = original.Modified
        m_constraintFeasible = original.ConstraintFeasible
        Dim theVal As SuggestedValue
        For Each theVal In SuggestedValues
            theVal.Value = original.GetValue(theVal.VarID)
        Next
    End Sub

    ''' <summary>
    ''' Linear search by variable ID. On a miss, a new value is appended whose default is the
    ''' matching decision variable's SuggestedValue. If no variable matches, the value keeps
    ''' SuggestedValue's own default. Either way the solution grows by one entry.
    ''' </summary>
    Public Function GetValue(ByVal varID As Long) As Double
        Dim theVal As SuggestedValue
        For Each theVal In m_suggestedValues
            If theVal.VarID = varID Then
                Return theVal.Value
            End If
        Next
        ' add newly defined variables to the end of the list
        theVal = New SuggestedValue
        theVal.VarID = varID
        Dim theVar As DecisionVariable
        For Each theVar In DecVars
            If theVar.VarID = varID Then
                theVal.Value = theVar.SuggestedValue
                Exit For
            End If
        Next
        m_suggestedValues.Add(theVal)
        Return theVal.Value
    End Function


    ''' <summary>
    ''' Updates the first entry with this variable's ID, or appends a new entry when none exists, so
    ''' each ID keeps a single entry.
    ''' </summary>
    Public Sub SetValue(ByVal theVar As DecisionVariable, ByVal value As Double)
        Dim theVal As SuggestedValue
        For Each theVal In m_suggestedValues
            If theVal.VarID = theVar.VarID Then
                theVal.Value = value
                Exit Sub
            End If
        Next
        ' add newly defined variables to the end of the list   
        theVal = New SuggestedValue
        theVal.VarID = theVar.VarID
        theVal.Value = value
        m_suggestedValues.Add(theVal)
    End Sub
    ''' <summary>
    ''' Checks only sol's values against this solution, in one direction, with exact Double
    ''' comparison. Looking up an ID that is missing here appends it via GetValue, so the comparison
    ''' can add entries to this solution.
    ''' </summary>
    Public Function AreEqual(ByVal sol As SuggestedSolution) As Boolean
        Try
            Dim theVal As SuggestedValue
            For Each theVal In sol.SuggestedValues
                If (GetValue(theVal.VarID) <> theVal.Value) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function
#End Region
#Region "Private Methods"
    Public Function ValidBounds() As Boolean
        Try
            ' Valid is set up front and cleared on the first failing value, so after the call it
            ' matches the return value whenever the loop runs to its end.
            Valid = True
            Dim theVal As SuggestedValue
            For Each theVal In m_suggestedValues
                Dim theVar As DecisionVariable = Me.GetVarByID(theVal.VarID)
                ' Values of excluded variables are skipped entirely, whatever they hold.
                If theVar.Included = True Then
                    ' check bounds
                    If theVal.Value < theVar.LowerBound Or theVal.Value > theVar.UpperBound Then
                        Valid = False
                        Return False
                    End If
                    ' must lie on a step if it's discrete
                    If theVar.Type = DecisionVariable.VariableType.VARDISCRETE OrElse theVar.Type = DecisionVariable.VariableType.VARINTEGER Then
                        ' The value must be a whole number of steps above the lower bound.
                        ' With lower bound 1 and step 0.5, a value of 2.5 leaves remainder 0
                        ' and passes, while 2.3 leaves a nonzero remainder and fails.
                        Dim D1 As New OQDouble(Math.IEEERemainder(theVal.Value - theVar.LowerBound, theVar.DiscreteStepSize))
                        If Not D1.EQ(0) Then
                            Valid = False
                            Return False
                        End If
                    Else
                        If theVar.Type = DecisionVariable.VariableType.VARBINARY Then
                            ' Binary variables must hold exactly 0 or 1, and here no tolerance is
                            ' applied.
                            If theVal.Value <> 0 And theVal.Value <> 1 Then
                                Valid = False
                                Return False
                            End If
                        End If
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            ' An error is shown to the user and the solution is reported as not valid.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Linear search of the shared variable list, returning Nothing when no variable has the ID.
    ''' </summary>
    Public Function GetVarByID(ByVal theID As Long) As DecisionVariable
        Dim theVar As DecisionVariable
        For Each theVar In m_decVars
            If theVar.VarID = theID Then
                Return theVar
            End If
        Next theVar
        Return Nothing
    End Function
#End Region
End Class
