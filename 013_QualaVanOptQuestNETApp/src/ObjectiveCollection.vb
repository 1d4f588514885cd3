Option Strict Off

''' <summary>
''' Only instances whose exact type is Objective get in; a subclass is rejected by the type checks
''' below, and Nothing fails on GetType.
''' </summary>
Public Class ObjectiveCollection
  Inherits CollectionBase
  '
  ' A strongly typed collection of Objective objects.
  '
  ' Methods
  Default Public Property Item(ByVal index As Integer) As Objective
    Get
      ' The cast cannot fail on stored items, because every add, insert or set passes OnValidate
      ' first.
      Return CType(List(index), Objective)
    End Get
    Set(ByVal value As Objective)
      List(index) = value
    End Set
  End Property

  Public Function Add(ByVal value As Objective) As Integer
    ' Returns the index at which the objective was placed.
    Return (List.Add(value))
  End Function

  Public Function IndexOf(ByVal value As Objective) As Integer
    Return (List.IndexOf(value))
  End Function

  Public Sub Insert(ByVal index As Integer, ByVal value As Objective)
    List.Insert(index, value)
  End Sub

  Public Sub Remove(ByVal value As Objective)
    ' CollectionBase throws ArgumentException when the value is not in the list.
    List.Remove(value)
  End Sub

  Public Function Contains(ByVal value As Objective) As Boolean
    ' If value is not of type Objective, this will return false.
    Return (List.Contains(value))
  End Function

  Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
    ' Insert additional code to be run only when inserting values.
    If (Not value.GetType().Equals(GetType(Objective))) Then
      Throw New ArgumentException("value must derive from type Objective.", "value")
    End If
  End Sub

  Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
    ' Insert additional code to be run only when removing values.
    If (Not value.GetType().Equals(GetType(Objective))) Then
      Throw New ArgumentException("value must derive from type Objective.", "value")
    End If
  End Sub

  Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
    ' Insert additional code to be run only when setting values.
    If (Not newValue.GetType().Equals(GetType(Objective))) Then
      Throw New ArgumentException("newValue must derive from type Objective.", "newValue")
    End If
  End Sub

  ''' <summary>
  ''' CollectionBase calls this before every add, insert, remove and set, so the checks in the
  ''' other hooks repeat this one.
  ''' </summary>
  Protected Overrides Sub OnValidate(ByVal value As [Object])
    ' Insert additional code to be run only when validating values.
    If (Not value.GetType().Equals(GetType(Objective))) Then
      Throw New ArgumentException("value must derive from type Objective.", "value")
    End If
  End Sub

End Class
