' Describes one simulation control that can become a decision variable: its name, category,
' resource-or-variable kind and element type. The element type is whole array, one array element,
' single element or unknown. Array shape is held as per-dimension limits, while Dim1 and Dim2 pick
' one element and StartIndex anchors the numbering. CalculateSymbolNumber combines these into a
' flat symbol number. DisplayName formats the name with zero-padded indices or index ranges.
' Equals compares field by field, and Match compares only name, kind, element type and indices.
Imports QualaVan.OptQuestNET

Public Class SimulationVariable

    ''' <summary>
    ''' ARRAY marks a whole array, which AllowInclude rejects and DisplayName shows as index ranges.
    ''' ARRAYELEMENT marks one element addressed by Dim1 and Dim2.
    ''' </summary>
    Enum ArenaVarElementType
        [ARRAY]
        [ARRAYELEMENT]
        [SINGLEELEMENT]
        [UNKNOWN]
    End Enum

    Enum SimulationVariableType
        [RESOURCE]
        [VARIABLE]
        [UNKNOWN]
    End Enum

    Private _controlName As String = "" ' name of the control
    Private _category As String = "" ' name of the category
    ''' <summary>
    ''' Stays -1 until set by a caller or by CalculateSymbolNumber for an array element.
    ''' </summary>
    Private _symbolNumber As Integer = -1 ' count of the variable
    Private _controlType As SimulationVariableType = SimulationVariableType.UNKNOWN
    Private _arrayType As ArenaVarElementType = ArenaVarElementType.UNKNOWN
    Private _currentValue As Double = 0
    ''' <summary>
    ''' DisplayName treats 1 as one-dimensional and any other value as two-dimensional.
    ''' </summary>
    Private _numDimensions As Integer = 0

    ' suggested values
    Private _dim1LowerLimit As Integer = -1 ' lower limit for dimension 1 of array
    ''' <summary>
    ''' Used both as the digit width for zero padding in DisplayName and as the row length in the
    ''' two-dimensional symbol formula.
    ''' </summary>
    Private _dim1UpperLimit As Integer = -1 ' upper limit for dim 1 (number of elements)
    Private _dim2LowerLimit As Integer = -1 ' lower limit for dimension 2 of array
    Private _dim2UpperLimit As Integer = -1 ' upper limit for dim 2 (number of elements)

    ' these are the actual values used in the simulation -- DO NOT SET
    Private _dim1 As Integer = -1
    ''' <summary>
    ''' A Dim2 of -1 selects the one-dimensional formula in CalculateSymbolNumber.
    ''' </summary>
    Private _dim2 As Integer = -1
    Private _startIndex As Integer = -1
    ''' <summary>
    ''' EndIndex is stored, copied and compared here, but no calculation in this class reads it.
    ''' </summary>
    Private _endIndex As Integer = -1

#Region " Properties "

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaVariableStrings"
        End Get
    End Property

    Public Property Category() As String
        Get
            Return (_category)
        End Get
        Set(ByVal Value As String)
            _category = Value
        End Set
    End Property

    Public Property ControlName() As String
        Get
            Return (_controlName)
        End Get
        Set(ByVal Value As String)
            _controlName = Value
        End Set
    End Property

    Public ReadOnly Property NodeLabel() As String
        Get
            Return (DisplayName() & " (" & ControlTypeAsText() & ")")
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Dim nameText As String
            Dim size As Integer
            Dim i As Integer
            nameText = _controlName
            ' Elements are padded to the digit count of the upper limit. E.g. name "Q", Dim1 7
            ' with upper limit 100 gives "Q[007]". Adding Dim2 3 with upper limit 12 gives
            ' "Q[007,03]".
            If ArrayType = ArenaVarElementType.ARRAYELEMENT Then
                size = NumLeadingZeros(_dim1, _dim1UpperLimit)
                nameText = nameText & "["
                For i = 0 To size - 1
                    nameText = nameText & "0"
                Next i
                nameText = nameText & _dim1.ToString()
                If _numDimensions = 1 Then
                    nameText = nameText & "]"
                Else
                    nameText = nameText & ","
                    size = NumLeadingZeros(_dim2, _dim2UpperLimit)
                    For i = 0 To size - 1
                        nameText = nameText & "0"
                    Next i
                    nameText = nameText & _dim2.ToString() & "]"
                End If
            ElseIf ArrayType = ArenaVarElementType.ARRAY Then
                ' Whole arrays show ranges, e.g. "Q[1..100,1..12]", and only this case trims the
                ' name. Any other element type returns the name unchanged.
                If _numDimensions = 1 Then
                    nameText = Trim(_controlName) & "[" & _dim1LowerLimit.ToString() & ".." & _dim1UpperLimit.ToString() & "]"
                Else
                    nameText = Trim(_controlName) & "[" & _dim1LowerLimit.ToString() & ".." & _dim1UpperLimit.ToString() & "," & _dim2LowerLimit.ToString() & ".." & _dim2UpperLimit.ToString() & "]"
                End If
            End If
            Return (nameText)
        End Get
    End Property

    Public ReadOnly Property SortName() As String
        Get
            ' Because element indices are zero-padded, text order matches numeric order within one
            ' array while indices stay within the upper limit, e.g. "Q[009]" before "Q[010]".
            Return (DisplayName)
        End Get
    End Property

    Public Property SymbolNumber() As Integer
        Get
            Return (_symbolNumber)
        End Get
        Set(ByVal Value As Integer)
            _symbolNumber = Value
        End Set
    End Property

    Public Property ControlType() As SimulationVariableType
        Get
            Return (_controlType)
        End Get
        Set(ByVal Value As SimulationVariableType)
            _controlType = Value
        End Set
    End Property

    Public ReadOnly Property ControlTypeAsText() As String
        Get
            Dim typeString As System.Resources.ResourceManager
            ' A new ResourceManager is built on every read. Any kind other than RESOURCE or
            ' VARIABLE, including the default UNKNOWN, yields the unknown string.
            typeString = New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            If _controlType = SimulationVariableType.RESOURCE Then
                Return (typeString.GetString("STR_RESOURCE"))
            ElseIf _controlType = SimulationVariableType.VARIABLE Then
                Return (typeString.GetString("STR_VARIABLE"))
            Else
                Return (typeString.GetString("STR_UNKNOWN"))
            End If
        End Get
    End Property

    Public Property ArrayType() As ArenaVarElementType
        Get
            Return (_arrayType)
        End Get
        Set(ByVal Value As ArenaVarElementType)
            _arrayType = Value
        End Set
    End Property

    Public Property CurrentValue() As Double
        Get
            Return (_currentValue)
        End Get
        Set(ByVal Value As Double)
            _currentValue = Value
        End Set
    End Property

    Public ReadOnly Property AllowInclude() As Boolean
        Get
            If Me.ArrayType = ArenaVarElementType.ARRAY Then
                Return (False)
            Else
                Return (True)
            End If
        End Get
    End Property

    Public Property NumDimensions() As Integer
        Get
            Return (_numDimensions)
        End Get
        Set(ByVal Value As Integer)
            _numDimensions = Value
        End Set
    End Property

    Public Property StartIndex() As Integer
        Get
            Return (_startIndex)
        End Get
        Set(ByVal Value As Integer)
            _startIndex = Value
        End Set
    End Property

    Public Property EndIndex() As Integer
        Get
            Return (_endIndex)
        End Get
        Set(ByVal Value As Integer)
            _endIndex = Value
        End Set
    End Property

    Public Property Dim1LowerLimit() As Integer
        Get
            Return (_dim1LowerLimit)
        End Get
        Set(ByVal Value As Integer)
            _dim1LowerLimit = Value
        End Set
    End Property

    Public Property Dim1UpperLimit() As Integer
        Get
            Return (_dim1UpperLimit)
        End Get
        Set(ByVal Value As Integer)
            _dim1UpperLimit = Value
        End Set
    End Property

    Public Property Dim2LowerLimit() As Integer
        Get
            Return (_dim2LowerLimit)
        End Get
        Set(ByVal Value As Integer)
            _dim2LowerLimit = Value
        End Set
    End Property

    Public Property Dim2UpperLimit() As Integer
        Get
            Return (_dim2UpperLimit)
        End Get
        Set(ByVal Value As Integer)
            _dim2UpperLimit = Value
        End Set
    End Property

    Public Property Dim1() As Integer
        Get
            Return (_dim1)
        End Get
        Set(ByVal Value As Integer)
            _dim1 = Value
        End Set
    End Property

    Public Property Dim2() As Integer
        Get
            Return (_dim2)
        End Get
        Set(ByVal Value As Integer)
            _dim2 = Value
        End Set
    End Property

#End Region

#Region " Construction and Copy "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies all fifteen fields, the same set Copy assigns. A new field needs adding here, in Copy
    ''' and, if it identifies the control, in Equals.
    ''' </summary>
    Public Sub New(ByVal original As SimulationVariable)
        _controlName = original.ControlName
        _category = original.Category
        _symbolNumber = original.SymbolNumber
        _controlType = original.ControlType
        _arrayType = original.ArrayType
        _currentValue = original.CurrentValue
        _numDimensions = original.NumDimensions
        _dim1LowerLimit = original.Dim1LowerLimit
        _dim1UpperLimit = original.Dim1UpperLimit
        _dim2LowerLimit = original.Dim2LowerLimit
        _dim2UpperLimit = original.Dim2UpperLimit
        _dim1 = original.Dim1
        _dim2 = original.Dim2
        _startIndex = original.StartIndex
        _endIndex = original.EndIndex
    End Sub
    Public Sub Copy(ByVal source As SimulationVariable)
        _controlName = source.ControlName
        _category = source.Category
        _symbolNumber = source.SymbolNumber
        _controlType = source.ControlType
        _arrayType = source.ArrayType
        _currentValue = source.CurrentValue
        _numDimensions = source.NumDimensions
        _dim1LowerLimit = source.Dim1LowerLimit
        _dim1UpperLimit = source.Dim1UpperLimit
        _dim2LowerLimit = source.Dim2LowerLimit
        _dim2UpperLimit = source.Dim2UpperLimit
        _dim1 = source.Dim1
        _dim2 = source.Dim2
        _startIndex = source.StartIndex
        _endIndex = source.EndIndex

    End Sub

#End Region

    Public Sub CalculateSymbolNumber()
        Try
            ' Only array elements are renumbered; every other type keeps its SymbolNumber. Each
            ' index has 1 subtracted and the lower limits are not consulted.
            If Me.ArrayType = ArenaVarElementType.ARRAYELEMENT Then
                If Me.Dim2 = -1 Then
                    Me.SymbolNumber = Me.StartIndex + Me.Dim1 - 1
                Else
                    ' Dim1 varies fastest. E.g. StartIndex 50, Dim1UpperLimit 4, Dim1 2 and Dim2 3
                    ' give 50 + 4*2 + 1 = 59. The one-dimensional formula with Dim1 2 gives 51.
                    Me.SymbolNumber = Me.StartIndex + Me.Dim1UpperLimit * (Me.Dim2 - 1) + (Me.Dim1 - 1)
                End If
            End If
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A typed overload comparing every field except CurrentValue, with names and category compared
    ''' case-sensitively. It returns at the first difference.
    ''' </summary>
    Public Function Equals(ByVal simVar As SimulationVariable) As Boolean
        Try
            If Not String.Equals(_category, simVar.Category) Then
                Return (False)
            End If
            If Not String.Equals(_controlName, simVar.ControlName) Then
                Return (False)
            End If

            If Not _symbolNumber = simVar.SymbolNumber Then
                Return (False)
            End If

            If Not _controlType = simVar.ControlType Then
                Return (False)
            End If

            If Not _arrayType = simVar.ArrayType Then
                Return (False)
            End If

            If Not _numDimensions = simVar.NumDimensions Then
                Return (False)
            End If

            If Not _dim1LowerLimit = simVar.Dim1LowerLimit Then
                Return (False)
            End If

            If Not _dim1UpperLimit = simVar.Dim1UpperLimit Then
                Return (False)
            End If

            If Not _dim2LowerLimit = simVar.Dim2LowerLimit Then
                Return (False)
            End If

            If Not _dim2UpperLimit = simVar.Dim2UpperLimit Then
                Return (False)
            End If

            If Not _dim1 = simVar.Dim1 Then
                Return (False)
            End If

            If Not _dim2 = simVar.Dim2 Then
                Return (False)
            End If

            If Not _startIndex = simVar.StartIndex Then
                Return (False)
            End If

            If Not _endIndex = simVar.EndIndex Then
                Return (False)
            End If

            Return (True)

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function

    Public Function Match(ByVal simVar As SimulationVariable) As Boolean
        Try
            ' Looser than Equals: the name is matched ignoring case, along with kind and element
            ' type. Category, symbol number and limits are not compared.
            If (String.Compare(Me.ControlName, simVar.ControlName, True) = 0) AndAlso _
               (Me.ControlType = simVar.ControlType) AndAlso _
               (simVar.ArrayType = Me.ArrayType) Then
                ' Single elements and whole arrays match on the fields above alone. Array elements
                ' must also agree on both Dim1 and Dim2.
                If ((simVar.ArrayType = ArenaVarElementType.SINGLEELEMENT) Or _
                    (simVar.ArrayType = ArenaVarElementType.ARRAY)) Then Return (True)
                If ((simVar.Dim1 = Me.Dim1) AndAlso _
                    (simVar.Dim2 = Me.Dim2)) Then Return (True)
            End If
            Return (False)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the difference in decimal digit counts, e.g. (7, 100) gives 2 and (42, 99) gives 0.
    ''' It is negative when the value has more digits, and DisplayName's padding loops then add
    ''' nothing.
    ''' </summary>
    Public Shared Function NumLeadingZeros(ByVal value As Integer, ByVal maxValue As Integer) As Integer
        Dim num1 As String
        Dim num2 As String
        num1 = value.ToString()
        num2 = maxValue.ToString
        Return num2.Length() - num1.Length()
    End Function

End Class
