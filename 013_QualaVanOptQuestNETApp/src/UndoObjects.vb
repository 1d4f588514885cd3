' Keeps suggested values per variable, each with a flag that records when its value changes, and
' an undo stack that holds at most ten entries with the newest first. Each undo entry stores an
' action, the object it affects and, for a modify, a copy taken at push time. Push builds that
' copy for the known model types, inserts the entry at index 0, trims the oldest and relabels the
' context menu. Pop discards entries and returns the next one. The menu given to the constructor
' mirrors the stack after every push and pop.
Option Explicit On

Public Class SuggestedValue
    Protected m_varID As Long = -1
    ''' <summary>
    ''' Starts at negative infinity. Assigning any different number marks the value as modified.
    ''' Example: from the default, setting 3.0 sets Modified; setting 3.0 again leaves it as it was.
    ''' </summary>
    Protected m_value As Double = Double.NegativeInfinity
    Protected m_modified As Boolean = False

    Public Property VarID() As Long
        Get
            Return m_varID
        End Get
        Set(ByVal Value As Long)
            m_varID = Value
        End Set
    End Property

    Public Property Value() As Double
        Get
            Return m_value
        End Get
        Set(ByVal Value As Double)
            ' Because NaN never compares equal, assigning NaN always counts as a change.
            If m_value <> Value Then
                m_value = Value
                m_modified = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Modified is left out of XML output. On load the Value setter still runs, so any loaded value
    ''' other than negative infinity comes back flagged as modified.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Modified() As Boolean
        Get
            Return m_modified
        End Get
        Set(ByVal Value As Boolean)
            m_modified = Value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies all three fields, including the modified flag, so a copy reports the same change
    ''' state as its source.
    ''' </summary>
    Public Sub New(ByVal original As SuggestedValue)
        m_varID = original.VarID
        m_value = original.Value
        m_modified = original.Modified
    End Sub

End Class

Public Class SuggestedValueCollection
    Inherits CollectionBase

    Public Default Property Item(ByVal index As Integer) As SuggestedValue
        Get
            Return CType(List(index), SuggestedValue)
        End Get
        Set(ByVal Value As SuggestedValue)
            List(index) = Value
        End Set
    End Property
    Public Function Add(ByVal value As SuggestedValue) As Integer
        Return (List.Add(value))
    End Function
    Public Function IndexOf(ByVal value As SuggestedValue) As Integer
        Return (List.IndexOf(value))
    End Function
    Public Sub Insert(ByVal index As Integer, ByVal value As SuggestedValue)
        List.Insert(index, value)
    End Sub
    Public Sub Remove(ByVal value As SuggestedValue)
        List.Remove(value)
    End Sub
    Public Function Contains(ByVal value As SuggestedValue) As Boolean
        Return (List.Contains(value))
    End Function
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        ' Compares the exact runtime type, so an instance of a subclass is rejected here despite
        ' the message text.
        If Not value.GetType() Is GetType(SuggestedValue) Then
            Throw New ArgumentException("value must derive from type SuggestedValue.", "value")
        End If
    End Sub
    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
        If Not value.GetType() Is GetType(SuggestedValue) Then
            Throw New ArgumentException("value must derive from type SuggestedValue.", "value")
        End If
    End Sub
    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        If Not newValue.GetType() Is GetType(SuggestedValue) Then
            Throw New ArgumentException("newValue must derive from type SuggestedValue.", "newValue")
        End If
    End Sub
    ''' <summary>
    ''' CollectionBase calls OnValidate before its insert, remove and set hooks, so the same
    ''' exact-type rule is checked there first.
    ''' </summary>
    Protected Overrides Sub OnValidate(ByVal value As Object)
        If Not value.GetType() Is GetType(SuggestedValue) Then
            Throw New ArgumentException("value must derive from type SuggestedValue.", "value")
        End If
    End Sub

End Class

Public Class UndoObject
    Public Enum UndoActionType
        NONE
        UNDODELETE
        UNDOMODIFY
    End Enum

    Private _undoAction As UndoActionType = UndoActionType.NONE
    Private _name As String
    Private _undoObject As Object = Nothing
    ''' <summary>
    ''' Push fills this only for UNDOMODIFY, with a copy of the object. For a delete it stays
    ''' Nothing and Data alone holds the object.
    ''' </summary>
    Private _snapshot As Object = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal action As UndoActionType, ByVal obj As Object, Optional ByVal snapshot As Object = Nothing)
        _name = name
        _undoAction = action
        _undoObject = obj
        _snapshot = snapshot
    End Sub

    Public Property UndoAction() As UndoActionType
        Get
            Return _undoAction
        End Get
        Set(ByVal value As UndoActionType)
            _undoAction = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Data() As Object
        Get
            Return _undoObject
        End Get
        Set(ByVal value As Object)
            _undoObject = value
        End Set
    End Property

    Public Property Snapshot() As Object
        Get
            Return _snapshot
        End Get
        Set(ByVal value As Object)
            _snapshot = value
        End Set
    End Property
End Class

Public Class UndoObjectCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Protected, so only this collection indexes it. The getter returns Nothing for any index at
    ''' or past Count rather than throwing.
    ''' </summary>
    Protected Default Property Item(ByVal index As Integer) As UndoObject
        Get
            If Me.Count > index Then
                Return CType(List(index), UndoObject)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As UndoObject)
            List(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Stack depth limit that Push enforces after every insert.
    ''' </summary>
    Private Const MAXUNDO As Integer = 10

    ''' <summary>
    ''' Objects of a type not listed below are still pushed, with no snapshot and no name.
    ''' </summary>
    Public Sub Push(ByVal obj As Object, ByVal action As UndoObject.UndoActionType)
        Dim undoName As String = Nothing

        Try
            Dim snapshot As Object = Nothing
            If TypeOf obj Is Constraint Then
                ' The copy constructor freezes the current state. Data keeps the live reference,
                ' which may change later.
                If action = UndoObject.UndoActionType.UNDOMODIFY Then snapshot = New Constraint(CType(obj, Constraint))
                undoName = CType(obj, Constraint).Name

            ElseIf TypeOf obj Is DecisionVariable Then
                If action = UndoObject.UndoActionType.UNDOMODIFY Then snapshot = New DecisionVariable(CType(obj, DecisionVariable))
                undoName = CType(obj, DecisionVariable).Name

            ElseIf TypeOf obj Is DecisionVariableCollection Then
                If action = UndoObject.UndoActionType.UNDOMODIFY Then
                    snapshot = New DecisionVariableCollection()
                    For Each v As DecisionVariable In CType(obj, DecisionVariableCollection)
                        ' The label comes from the first variable only. Example: a collection
                        ' holding x1 and x2 gives "x1,...". For a delete, or for an empty
                        ' collection, the name stays Nothing.
                        If undoName Is Nothing OrElse undoName.Length = 0 Then
                            undoName = v.Name + ",..."
                        End If
                        Dim varToAdd As New DecisionVariable(v)
                        CType(snapshot, DecisionVariableCollection).Add(varToAdd)
                    Next
                End If

            ElseIf TypeOf obj Is Objective Then
                If action = UndoObject.UndoActionType.UNDOMODIFY Then snapshot = New Objective(CType(obj, Objective))
                undoName = CType(obj, Objective).Name

            ElseIf TypeOf obj Is SuggestedSolution Then
                If action = UndoObject.UndoActionType.UNDOMODIFY Then snapshot = New SuggestedSolution(CType(obj, SuggestedSolution))
                undoName = "Suggested Solution"
            End If

            ' Push a copy of the object onto the stack
            Dim undoObj As New UndoObject(undoName, action, obj, snapshot)
            ' Index 0 is always the newest entry, and Pop and the menu both rely on that order.
            List.Insert(0, undoObj)

            ' Trim the stack back to the specified max size
            Do While List.Count > MAXUNDO
                ' Removes the oldest entries. Example: an eleventh push leaves 11 entries, and the
                ' one at index 10 is dropped.
                List.RemoveAt(MAXUNDO)
            Loop

            ' Needs the menu from the constructor. A failure here is caught below, after the entry
            ' is already on the stack.
            UpdateContextMenus()
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers cannot tell that a push
            ' failed.
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Discards the popCount minus 1 newest entries, then removes and returns the next one.
    ''' Example: with 5 entries and popCount 3, two are dropped, the third newest is returned and 2
    ''' remain. When popCount is 1 or less, the newest entry is returned.
    ''' </summary>
    Public Function Pop(ByVal popCount As Integer) As UndoObject
        Dim undoObj As UndoObject
        Try
            For i As Integer = 1 To popCount - 1
                If Count > 0 Then RemoveAt(0)
            Next i

            If Count > 0 Then
                undoObj = Me.Item(0)
                RemoveAt(0)
            Else
                ' On an empty stack the result is Nothing, and the menu is still refreshed so that
                ' every item is hidden.
                undoObj = Nothing
            End If
            UpdateContextMenus()
            Return undoObj
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
        ' Reached only when an exception was caught above.
        Return Nothing

    End Function

    Protected m_undoContextMenu As ContextMenu
    Protected Sub UpdateContextMenus()
        ' Menu item i labels stack entry i, so picking item i corresponds to Pop(i + 1). Example:
        ' with 5 items and 3 entries, items 0 to 2 are shown and items 3 and 4 are hidden.
        Dim menuSize As Integer = Math.Min(m_undoContextMenu.MenuItems.Count, Me.Count)
        For i As Integer = 0 To menuSize - 1
            ' Produces text such as "Modify x1". A name of Nothing leaves just the action word and
            ' a space.
            m_undoContextMenu.MenuItems(i).Text = UndoText(Me.Item(i).UndoAction) + " " + Me.Item(i).Name
            m_undoContextMenu.MenuItems(i).Visible = True
        Next i

        For i As Integer = menuSize To m_undoContextMenu.MenuItems.Count - 1
            m_undoContextMenu.MenuItems(i).Visible = False
        Next
    End Sub

    Protected Function IndexOf(ByVal value As UndoObject) As Integer
        Return (List.IndexOf(value))
    End Function
    Protected Sub Insert(ByVal index As Integer, ByVal value As UndoObject)
        List.Insert(index, value)
    End Sub
    Protected Sub Remove(ByVal value As UndoObject)
        List.Remove(value)
    End Sub
    Protected Function Contains(ByVal value As UndoObject) As Boolean
        Return (List.Contains(value))
    End Function
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        If Not value.GetType() Is GetType(UndoObject) Then
            Throw New ArgumentException("value must derive from type UndoObject.", "value")
        End If
    End Sub
    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
        If Not value.GetType() Is GetType(UndoObject) Then
            Throw New ArgumentException("value must derive from type UndoObject.", "value")
        End If
    End Sub
    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
        If Not newValue.GetType() Is GetType(UndoObject) Then
            Throw New ArgumentException("newValue must derive from type UndoObject.", "newValue")
        End If
    End Sub
    Protected Overrides Sub OnValidate(ByVal value As Object)
        If Not value.GetType() Is GetType(UndoObject) Then
            Throw New ArgumentException("value must derive from type UndoObject.", "value")
        End If
    End Sub

    Public Sub New(ByVal undoMenu As ContextMenu)
        m_undoContextMenu = undoMenu
        ' Every item starts hidden because the stack is empty until the first Push.
        For i As Integer = 0 To undoMenu.MenuItems.Count - 1
            undoMenu.MenuItems(i).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Gives the verb shown before each entry's name in the menu. An unknown value yields an empty
    ''' string.
    ''' </summary>
    Protected Function UndoText(ByVal action As UndoObject.UndoActionType) As String
        Select Case action
            Case UndoObject.UndoActionType.NONE
                Return "none"
            Case UndoObject.UndoActionType.UNDODELETE
                Return "Delete"
            Case UndoObject.UndoActionType.UNDOMODIFY
                Return "Modify"
            Case Else
                Return ""
        End Select
    End Function

End Class
