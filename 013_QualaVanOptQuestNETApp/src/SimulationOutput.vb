' Holds the description of one simulation response: its name, category, data type, response type
' and, for arrays, its dimension limits and element indices. DisplayName, SortName and NodeLabel
' build text from these fields, padding element indices with zeros as
' SimulationVariable.NumLeadingZeros reports. The copy constructor and Copy duplicate the same
' fields that Equals compares, leaving out ProcessID. Match is a looser test that ignores case in
' names and, for single or whole-array outputs, ignores the indices.
Imports System.Resources
Public Class SimulationOutput

#Region " Enums "
    ' Arena Response Types
    Public Enum SimulationOutputType
        TALLY = 0
        OUTPUT = 1
        CSTAT = 2
        DSTAT = 3
        COUNTER = 4
        VARIABLE = 5
        UNKNOWN = 6
    End Enum

    Public Enum ArenaOutElementType
        ARRAY = 0
        ARRAYELEMENT = 1
        SINGLEELEMENT = 2
        UNKNOWN = 3
    End Enum
#End Region

#Region " Properties "
    Private _responseName As String = ""
    Private _category As String = ""
    Private _dataType As String = ""
    ''' <summary>
    ''' Stays -1 until a symbol number is assigned.
    ''' </summary>
    Private _symbolNumber As Integer = -1

    Private _responseType As SimulationOutputType = SimulationOutputType.UNKNOWN

    ''' <summary>
    ''' Stays UNKNOWN until set, so AllowInclude is True and DisplayName returns the plain name
    ''' until then.
    ''' </summary>
    Private _ArrayType As ArenaOutElementType = ArenaOutElementType.UNKNOWN
    ' ArenaOutElementType.SINGLEELEMENT  // not an array element
    ' ArenaOutElementType.ARRAY // not an array element but the response comprises the entire contents of the array
    ' ArenaOutElementType.ARRAYELEMENT // this response represents an array element

    Private _processID As String

    Private _numDimensions As Integer = 0 ' 0, 1 or 2 dimensions
    ''' <summary>
    ''' Limits of each dimension, used to format whole-array names and to size the zero padding of
    ''' element indices; -1 until set.
    ''' </summary>
    Private _dim1LowerLimit As Integer = -1
    Private _dim1UpperLimit As Integer = -1
    Private _dim2LowerLimit As Integer = -1
    Private _dim2UpperLimit As Integer = -1

    ''' <summary>
    ''' Element indices used only for ARRAYELEMENT responses in names, in Equals and in Match.
    ''' </summary>
    Private _dim1 As Integer = -1
    Private _dim2 As Integer = -1
    Private _StartIndex As Integer = -1
    Private _EndIndex As Integer = -1

    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaOutputVariableStrings"
        End Get
    End Property

    Public Property Category() As String
        Get
            Return _category
        End Get
        Set(ByVal Value As String)
            _category = Value
        End Set
    End Property

    Public Property ResponseName() As String
        Get
            Return _responseName
        End Get
        Set(ByVal Value As String)
            _responseName = Value
        End Set
    End Property

    ''' <summary>
    ''' Whole arrays (ARRAY) cannot be included; every other element type, UNKNOWN too, can.
    ''' </summary>
    Public ReadOnly Property AllowInclude() As Boolean
        Get
            If (ArrayType = ArenaOutElementType.ARRAY) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    Public Property DataType() As String
        Get
            Return _dataType
        End Get
        Set(ByVal Value As String)
            _dataType = Value
        End Set
    End Property

    Public Property ProcessID() As String
        Get
            Return _processID
        End Get
        Set(ByVal Value As String)
            _processID = Value
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Dim name As String = _responseName

            ' Elements get their indices in brackets, each padded with zeros; e.g. if
            ' NumLeadingZeros returns 1 for index 3, a one-dimensional element "Q" shows as
            ' "Q[03]".
            If _ArrayType = ArenaOutElementType.ARRAYELEMENT Then
                Dim numZeros As Integer
                Dim i As Integer
                numZeros = SimulationVariable.NumLeadingZeros(_dim1, _dim1UpperLimit)
                name &= "["
                For i = 0 To numZeros - 1
                    name &= "0"
                Next
                name &= _dim1.ToString()
                ' Any count other than 1 is formatted as two dimensions.
                If (_numDimensions = 1) Then
                    name &= "]"
                Else
                    name &= ","
                    numZeros = SimulationVariable.NumLeadingZeros(_dim2, _dim2UpperLimit)
                    For i = 0 To numZeros - 1
                        name &= "0"
                    Next
                    name &= _dim2.ToString()
                    name &= "]"
                End If
                Return name
            ElseIf (_ArrayType = ArenaOutElementType.ARRAY) Then
                Dim bName As String
                ' Whole arrays show their index ranges instead, e.g. limits 1 and 10 give
                ' "Q[1..10]", or "Q[1..3,1..4]" with two dimensions; only here is the name
                ' trimmed.
                If _numDimensions = 1 Then
                    bName = Trim(_responseName) & "[" & _dim1LowerLimit.ToString() & ".." _
                        & _dim1UpperLimit.ToString() & "]"
                    Return bName
                Else
                    bName = Trim(_responseName) & "[" & _dim1LowerLimit.ToString() & ".." _
                        & _dim1UpperLimit.ToString() & "," & _dim2LowerLimit.ToString() & ".." & _dim2UpperLimit.ToString() & "]"
                    Return bName
                End If
            End If
            Return name
        End Get
    End Property

    Public ReadOnly Property BracketedName() As String
        Get
            Return "[" & DisplayName & "]"
        End Get
    End Property

    Public ReadOnly Property NodeLabel() As String
        Get
            Return DisplayName & " (" & ResponseTypeAsText & ")"
        End Get
    End Property

    ''' <summary>
    ''' Starts with the category so responses group by category, then adds padded indices for
    ''' elements only; whole arrays and single elements get no brackets.
    ''' </summary>
    Public ReadOnly Property SortName() As String
        Get
            Dim name As String
            name = _category & " " & _responseName
            If _ArrayType = ArenaOutElementType.ARRAYELEMENT Then
                Dim numZeros As Integer
                Dim i As Integer
                numZeros = SimulationVariable.NumLeadingZeros(_dim1, _dim1UpperLimit)
                name &= "["
                For i = 0 To numZeros - 1
                    name &= "0"
                Next
                If (_numDimensions = 1) Then
                    name &= _dim1.ToString & "]"
                Else
                    name &= _dim1.ToString & ","
                    numZeros = SimulationVariable.NumLeadingZeros(_dim2, _dim2UpperLimit)
                    For i = 0 To numZeros - 1
                        name &= "0"
                    Next
                    name &= _dim2.ToString & "]"
                End If
            End If
            Return name
        End Get
    End Property

    Public Property SymbolNumber() As Integer
        Get
            Return _symbolNumber
        End Get
        Set(ByVal Value As Integer)
            _symbolNumber = Value
        End Set
    End Property

    Public Property ResponseType() As SimulationOutputType
        Get
            Return _responseType
        End Get
        Set(ByVal Value As SimulationOutputType)
            _responseType = Value
        End Set
    End Property

    Public ReadOnly Property ResponseTypeAsText() As String
        Get
            ' Response types map to localized text; Case Else is reached only for values outside
            ' the enum and yields an empty string.
            Dim myResources As New ResourceManager(MyStrings, [GetType]().Assembly)
            Select Case _responseType
                Case SimulationOutputType.COUNTER
                    Return myResources.GetString("STR_COUNTER")
                Case SimulationOutputType.CSTAT
                    Return myResources.GetString("STR_CSTAT")
                Case SimulationOutputType.DSTAT
                    Return myResources.GetString("STR_DSTAT")
                Case SimulationOutputType.OUTPUT
                    Return myResources.GetString("STR_OUTPUT")
                Case SimulationOutputType.TALLY
                    Return myResources.GetString("STR_TALLY")
                Case SimulationOutputType.VARIABLE
                    Return myResources.GetString("STR_VARIABLE")
                Case SimulationOutputType.UNKNOWN
                    Return myResources.GetString("STR_UNKNOWN")
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public Property ArrayType() As ArenaOutElementType
        Get
            Return _ArrayType
        End Get
        Set(ByVal Value As ArenaOutElementType)
            _ArrayType = Value
        End Set
    End Property

    Public Property NumDimensions() As Integer
        Get
            Return _numDimensions
        End Get
        Set(ByVal value As Integer)
            _numDimensions = value
        End Set
    End Property
    Public Property StartIndex() As Integer
        Get
            Return _StartIndex
        End Get
        Set(ByVal value As Integer)
            _StartIndex = value
        End Set
    End Property
    Public Property EndIndex() As Integer
        Get
            Return _EndIndex
        End Get
        Set(ByVal value As Integer)
            _EndIndex = value
        End Set
    End Property
    Public Property Dim1LowerLimit() As Integer
        Get
            Return _dim1LowerLimit
        End Get
        Set(ByVal value As Integer)
            _dim1LowerLimit = value
        End Set
    End Property
    Public Property Dim1UpperLimit() As Integer
        Get
            Return _dim1UpperLimit
        End Get
        Set(ByVal value As Integer)
            _dim1UpperLimit = value
        End Set
    End Property
    Public Property Dim2LowerLimit() As Integer
        Get
            Return _dim2LowerLimit
        End Get
        Set(ByVal value As Integer)
            _dim2LowerLimit = value
        End Set
    End Property
    Public Property Dim2UpperLimit() As Integer
        Get
            Return _dim2UpperLimit
        End Get
        Set(ByVal value As Integer)
            _dim2UpperLimit = value
        End Set
    End Property
    Public Property Dim1() As Integer
        Get
            Return _dim1
        End Get
        Set(ByVal value As Integer)
            _dim1 = value
        End Set
    End Property
    Public Property Dim2() As Integer
        Get
            Return _dim2
        End Get
        Set(ByVal value As Integer)
            _dim2 = value
        End Set
    End Property

#End Region

#Region " Construction and Copy "
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies every field except ProcessID, which is left unset.
    ''' </summary>
    Public Sub New(ByVal original As SimulationOutput)
        _responseName = original.ResponseName
        _category = original.Category
        _dataType = original.DataType
        _symbolNumber = original.SymbolNumber
        _responseType = original.ResponseType
        _ArrayType = original.ArrayType
        _numDimensions = original.NumDimensions
        _dim1LowerLimit = original.Dim1LowerLimit
        _dim1UpperLimit = original.Dim1UpperLimit
        _dim2LowerLimit = original.Dim2LowerLimit
        _dim2UpperLimit = original.Dim2UpperLimit
        _dim1 = original.Dim1
        _dim2 = original.Dim2
        _StartIndex = original.StartIndex
        _EndIndex = original.EndIndex
    End Sub
    ''' <summary>
    ''' Overwrites this object's fields from source with the same field set as the copy constructor,
    ''' so ProcessID keeps its current value.
    ''' </summary>
    Public Sub Copy(ByVal source As SimulationOutput)
        _responseName = source.ResponseName
        _category = source.Category
        _dataType = source.DataType
        _symbolNumber = source.SymbolNumber
        _responseType = source.ResponseType
        _ArrayType = source.ArrayType
        _numDimensions = source.NumDimensions
        _dim1LowerLimit = source.Dim1LowerLimit
        _dim1UpperLimit = source.Dim1UpperLimit
        _dim2LowerLimit = source.Dim2LowerLimit
        _dim2UpperLimit = source.Dim2UpperLimit
        _dim1 = source.Dim1
        _dim2 = source.Dim2
        _StartIndex = source.StartIndex
        _EndIndex = source.EndIndex
    End Sub

    ''' <summary>
    ''' Compares the fields one by one and jumps to BadExit on the first difference; strings compare
    ''' case-sensitively, and ProcessID is not compared.
    ''' </summary>
    Public Overloads Function Equals(ByVal simVar As SimulationOutput) As Boolean
        Dim bIdentical As Boolean   ' TRUE = equivalent output variable objects
        Try
            bIdentical = True
            If Not String.Equals(_category, simVar.Category) Then
                bIdentical = False
                GoTo BadExit
            End If
            If Not String.Equals(_responseName, simVar.ResponseName) Then
                bIdentical = False
                GoTo BadExit
            End If
            If Not String.Equals(_dataType, simVar.DataType) Then
                bIdentical = False
                GoTo BadExit
            End If
            If _responseType <> simVar.ResponseType Then
                bIdentical = False
                GoTo BadExit
            End If
            If _ArrayType <> simVar.ArrayType Then
                bIdentical = False
                GoTo BadExit
            End If
            If _numDimensions <> simVar.NumDimensions Then
                bIdentical = False
                GoTo BadExit
            End If
            If _dim1LowerLimit <> simVar.Dim1LowerLimit Then
                bIdentical = False
                GoTo BadExit
            End If
            If _dim1UpperLimit <> simVar.Dim1UpperLimit Then
                bIdentical = False
                GoTo BadExit
            End If
            If _dim2LowerLimit <> simVar.Dim2LowerLimit Then
                bIdentical = False
                GoTo BadExit
            End If
            If _dim2UpperLimit <> simVar.Dim2UpperLimit Then
                bIdentical = False
                GoTo BadExit
            End If
            If _dim1 <> simVar.Dim1 Then
                bIdentical = False
                GoTo BadExit
            End If
            If _dim2 <> simVar.Dim2 Then
                bIdentical = False
                GoTo BadExit
            End If
            If _StartIndex <> simVar.StartIndex Then
                bIdentical = False
                GoTo BadExit
            End If
            If _EndIndex <> simVar.EndIndex Then
                bIdentical = False
                GoTo BadExit
            End If
            If bIdentical Then
                Return (True)
            End If
BadExit:
            Return (False)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Matches on case-insensitive name and equal response type; the indices must also match unless
    ''' outvar is a single element or a whole array, e.g. element [2,3] matches an ARRAY outvar of
    ''' the same name.
    ''' </summary>
    Public Function Match(ByVal outvar As SimulationOutput) As Boolean
        Try
            If (String.Compare(ResponseName, outvar.ResponseName, True) = 0 AndAlso ResponseType = outvar.ResponseType) Then
                If (outvar.ArrayType = ArenaOutElementType.SINGLEELEMENT Or outvar.ArrayType = ArenaOutElementType.ARRAY) Or _
                    (outvar.Dim1 = Dim1 AndAlso outvar.Dim2 = Dim2) Then
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function
#End Region
End Class
