''' <summary>
''' Typed list of DecisionVariable; every add, insert, set and remove passes the exact-type checks
''' below.
''' </summary>
Public Class DecisionVariableCollection
    Inherits System.Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Property Item(ByVal index As Integer) As DecisionVariable
        Get
            ' Reads go through List, and every element stored through it passed OnValidate, so
            ' this cast succeeds for any element held.
            Return CType(List.Item(index), DecisionVariable)
        End Get
        Set(ByVal value As DecisionVariable)
            ' The value is checked by OnValidate and then OnSet before it replaces the old one; a
            ' rejected value leaves the old element at that index.
            List.Item(index) = value
        End Set
    End Property

    Public Function Add(ByVal value As DecisionVariable) As Integer
        ' Returns the index of the new element, which is the count before the add, e.g. 0 for an
        ' empty collection.
        Return List.Add(value)
    End Function

    Public Function IndexOf(ByVal value As DecisionVariable) As Integer
        Return List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As DecisionVariable)
        ' The index may run from 0 to Count; Count appends.
        List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As DecisionVariable)
        ' A value that is not in the list raises ArgumentException.
        List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As DecisionVariable) As Boolean
        Return List.Contains(value)
    End Function

    ''' <summary>
    ''' GetType.Equals compares exact runtime types, so an instance of a class deriving from
    ''' DecisionVariable is rejected as well.
    ''' </summary>
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        If Not value.GetType.Equals(GetType(DecisionVariable)) Then
            Throw New ArgumentException("value must derive from type DecisionVariable.", "value")
        End If
    End Sub

    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
        If Not value.GetType.Equals(GetType(DecisionVariable)) Then
            Throw New ArgumentException("value must derive from type DecisionVariable.", "value")
        End If
    End Sub

    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        If Not newValue.GetType.Equals(GetType(DecisionVariable)) Then
            Throw New ArgumentException("newValue must derive from type DecisionVariable.", "newValue")
        End If
    End Sub

    ''' <summary>
    ''' CollectionBase calls this before OnInsert, OnSet and OnRemove, so a wrong type is turned
    ''' away here first; a Nothing value makes GetType throw NullReferenceException.
    ''' </summary>
    Protected Overrides Sub OnValidate(ByVal value As Object)
        If Not value.GetType.Equals(GetType(DecisionVariable)) Then
            Throw New ArgumentException("value must derive from type DecisionVariable.", "value")
        End If
    End Sub
End Class
