''' <summary>
''' Typed list of SimulationOutput. IndexOf, Contains and Remove match by Object.Equals, which
''' SimulationOutput does not override, so they find only the same instance.
''' </summary>
Public Class SimulationOutputCollection
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Keeps SimulationOutput objects in CollectionBase's inner list and exposes typed wrappers
    ''' over its List view. Add, Insert, Remove and the Item setter each call OnValidate first and
    ''' then the matching OnInsert, OnRemove or OnSet hook, so the list changes only for values
    ''' whose runtime type is exactly SimulationOutput. The getter, IndexOf and Contains run none of
    ''' these checks.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As SimulationOutput
        Get
            Return CType(List.Item(index), SimulationOutput)
        End Get
        Set(ByVal value As SimulationOutput)
            List.Item(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the new item's zero-based index, which equals Count before the call; for example,
    ''' adding to a list of 3 items returns 3.
    ''' </summary>
    Public Function Add(ByVal value As SimulationOutput) As Integer
        Return List.Add(value)
    End Function

    Public Function IndexOf(ByVal value As SimulationOutput) As Integer
        Return List.IndexOf(value)
    End Function

    ''' <summary>
    ''' An index equal to Count appends; an index below 0 or above Count throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal value As SimulationOutput)
        List.Insert(index, value)
    End Sub

    ''' <summary>
    ''' If no stored entry matches, CollectionBase throws ArgumentException after the type check
    ''' passes.
    ''' </summary>
    Public Sub Remove(ByVal value As SimulationOutput)
        List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As SimulationOutput) As Boolean
        Return List.Contains(value)
    End Function

    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        ' The exact-type test rejects instances of derived classes too. A Nothing value throws
        ' NullReferenceException from GetType, not ArgumentException.
        If Not value.GetType().Equals(GetType(SimulationOutput)) Then
            Throw New ArgumentException("value must derive from type SimulationOutput.", "value")
        End If
    End Sub

    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
        If Not value.GetType().Equals(GetType(SimulationOutput)) Then
            Throw New ArgumentException("value must derive from type SimulationOutput.", "value")
        End If
    End Sub

    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        If Not newValue.GetType().Equals(GetType(SimulationOutput)) Then
            Throw New ArgumentException("newValue must derive from type SimulationOutput.", "newValue")
        End If
    End Sub

    Protected Overrides Sub OnValidate(ByVal value As Object)
        If Not value.GetType().Equals(GetType(SimulationOutput)) Then
            Throw New ArgumentException("value must derive from type SimulationOutput.", "value")
        End If
    End Sub

End Class
