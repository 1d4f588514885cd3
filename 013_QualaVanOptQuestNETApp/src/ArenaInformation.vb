' Reads an XML description of a simulation model's controls and responses into two typed
' collections. ReadXML walks the text forward with XmlTextReader. For each recognised element that
' has attributes, it builds one SimulationVariable (Resource, VariableControl) or one
' SimulationOutput (VariableResponse, DStat, CStat, Tally, Counter, Output) and appends it.
' Category and DataType, set here, are the fields ArenaExplorerForm uses as tree labels. Items are
' appended and never cleared, so calling ReadXML twice on one instance accumulates both inputs.
Imports System.Xml
Imports System.Globalization

Public Class ArenaInformation
    ''' <summary>
    ''' ReadXML fills both collections in document order; the constructor starts them empty.
    ''' </summary>
    Public SimulationVariables As SimulationVariableCollection
    Public SimulationOutputs As SimulationOutputCollection

    'Strings for reading XML files
    Private Const ELEMENT_RESOURCE As String = "Resource"
    Private Const ELEMENT_VARCONTROL As String = "VariableControl"
    Private Const ELEMENT_VARRESPONSE As String = "VariableResponse"
    Private Const ELEMENT_DSTAT As String = "DStat"
    Private Const ELEMENT_CSTAT As String = "CStat"
    Private Const ELEMENT_TALLY As String = "Tally"
    Private Const ELEMENT_COUNTER As String = "Counter"
    Private Const ELEMENT_OUTPUT As String = "Output"

    ''' <summary>
    ''' Attribute names are matched exactly as written, since XML names are case-sensitive. A
    ''' missing attribute reads as Nothing.
    ''' </summary>
    Private Const ATTR_NAME As String = "name"
    Private Const ATTR_NUMBER As String = "number"
    Private Const ATTR_CATEGORY As String = "category"
    Private Const ATTR_INITCAP As String = "initialcapacity"
    Private Const ATTR_CLEAR As String = "clearoption"
    Private Const ATTR_STARTINDEX As String = "startingvariableindex"
    Private Const ATTR_ENDINDEX As String = "endingvariableindex"
    Private Const ATTR_NUMDIMS As String = "numdimensions"
    Private Const ATTR_LOWERLIMIT1 As String = "firstlowerlimit"
    Private Const ATTR_UPPERLIMIT1 As String = "firstupperlimit"
    Private Const ATTR_LOWERLIMIT2 As String = "secondlowerlimit"
    Private Const ATTR_UPPERLIMIT2 As String = "secondupperlimit"
    Private Const ATTR_INITVALUE As String = "initialvalue"
    Private Const ATTR_DATATYPE As String = "datatype"
    Private Const ATTR_PROCESSID As String = "processID"

    Public Sub New()
        Me.SimulationVariables = New SimulationVariableCollection
        Me.SimulationOutputs = New SimulationOutputCollection
    End Sub

    ''' <summary>
    ''' s is the XML text itself, not a file path, because the reader is opened in Document mode on
    ''' the string. Any parse or conversion error ends the scan and shows the exception, and the
    ''' items read before it stay in the collections.
    ''' </summary>
    Public Sub ReadXML(ByVal s As String)
        Dim reader As XmlTextReader
        Dim name As String
        Dim value As String
        Dim tmpVar As SimulationVariable
        Dim tmpOut As SimulationOutput


        reader = New XmlTextReader(s, XmlNodeType.Document, Nothing)
        ' With no resolver, external DTDs and entities referenced by the text are not fetched.
        reader.XmlResolver = Nothing
        Try
            ' Elements are matched by name at any depth, and nesting is ignored. Elements with
            ' other names, or with no attributes, are skipped.
            Do While reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    name = reader.Name
                    If name = ELEMENT_RESOURCE Then
                        If reader.HasAttributes Then
                            tmpVar = New SimulationVariable()
                            tmpVar.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpVar.ControlName = reader.GetAttribute(ATTR_NAME)
                            tmpVar.ControlType = SimulationVariable.SimulationVariableType.RESOURCE
                            tmpVar.ArrayType = SimulationVariable.ArenaVarElementType.SINGLEELEMENT
                            ' Integer.Parse uses the current culture, unlike the Double.Parse
                            ' below. A missing number attribute throws and ends the whole read.
                            tmpVar.SymbolNumber = Integer.Parse(reader.GetAttribute(ATTR_NUMBER))
                            value = reader.GetAttribute(ATTR_INITCAP)
                            ' Only the exact text "Infinite" maps to positive infinity; any other
                            ' value goes through Double.Parse, which uses the invariant culture's
                            ' number format.
                            If String.Compare(value, "Infinite") = 0 Then
                                tmpVar.CurrentValue = Double.PositiveInfinity
                            Else
                                tmpVar.CurrentValue = Double.Parse(value, CultureInfo.InvariantCulture)
                            End If
                            Me.SimulationVariables.Add(tmpVar)
                        End If
                    ElseIf name = ELEMENT_VARCONTROL Then
                        If reader.HasAttributes Then
                            tmpVar = New SimulationVariable()
                            tmpVar.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpVar.ControlName = reader.GetAttribute(ATTR_NAME)
                            tmpVar.ControlType = SimulationVariable.SimulationVariableType.VARIABLE
                            value = reader.GetAttribute(ATTR_NUMBER)
                            ' Unlike Resource, an empty number is allowed and stored as -1. The
                            ' attribute must still be present, since Nothing has no Length.
                            If value.Length > 0 Then
                                tmpVar.SymbolNumber = Integer.Parse(value)
                            Else
                                tmpVar.SymbolNumber = -1
                            End If
                            tmpVar.CurrentValue = 0D

                            value = reader.GetAttribute(ATTR_INITVALUE)
                            If String.Compare(value, "Infinite") = 0 Then
                                tmpVar.CurrentValue = Double.PositiveInfinity
                            Else
                                tmpVar.CurrentValue = Double.Parse(value, CultureInfo.InvariantCulture)
                            End If
                            ' All seven index and limit attributes are required; any missing or
                            ' non-integer one stops the read.
                            tmpVar.StartIndex = Integer.Parse(reader.GetAttribute(ATTR_STARTINDEX))
                            tmpVar.EndIndex = Integer.Parse(reader.GetAttribute(ATTR_ENDINDEX))
                            tmpVar.NumDimensions = Integer.Parse(reader.GetAttribute(ATTR_NUMDIMS))
                            tmpVar.Dim1LowerLimit = Integer.Parse(reader.GetAttribute(ATTR_LOWERLIMIT1))
                            tmpVar.Dim1UpperLimit = Integer.Parse(reader.GetAttribute(ATTR_UPPERLIMIT1))
                            tmpVar.Dim2LowerLimit = Integer.Parse(reader.GetAttribute(ATTR_LOWERLIMIT2))
                            tmpVar.Dim2UpperLimit = Integer.Parse(reader.GetAttribute(ATTR_UPPERLIMIT2))
                            ' For example, numdimensions="0", startingvariableindex="12" and
                            ' number="7" give a SINGLEELEMENT with SymbolNumber 12. The number
                            ' read above survives only for arrays.
                            If tmpVar.NumDimensions > 0 Then
                                tmpVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAY
                            Else
                                tmpVar.ArrayType = SimulationVariable.ArenaVarElementType.SINGLEELEMENT
                                tmpVar.SymbolNumber = tmpVar.StartIndex
                            End If
                            Me.SimulationVariables.Add(tmpVar)
                        End If
                    ElseIf name = ELEMENT_VARRESPONSE Then
                        If reader.HasAttributes Then
                            tmpOut = New SimulationOutput()
                            tmpOut.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpOut.ResponseName = reader.GetAttribute(ATTR_NAME)
                            tmpOut.ResponseType = SimulationOutput.SimulationOutputType.VARIABLE
                            ' VariableResponse carries no datatype attribute, so DataType is fixed
                            ' to a constant label for every response of this kind.
                            tmpOut.DataType = "Variable"
                            value = reader.GetAttribute(ATTR_NUMBER)
                            If value.Length > 0 Then
                                tmpOut.SymbolNumber = Integer.Parse(value)
                            Else
                                tmpOut.SymbolNumber = -1
                            End If
                            tmpOut.StartIndex = Integer.Parse(reader.GetAttribute(ATTR_STARTINDEX))
                            tmpOut.EndIndex = Integer.Parse(reader.GetAttribute(ATTR_ENDINDEX))
                            tmpOut.NumDimensions = Integer.Parse(reader.GetAttribute(ATTR_NUMDIMS))
                            tmpOut.Dim1LowerLimit = Integer.Parse(reader.GetAttribute(ATTR_LOWERLIMIT1))
                            tmpOut.Dim1UpperLimit = Integer.Parse(reader.GetAttribute(ATTR_UPPERLIMIT1))
                            tmpOut.Dim2LowerLimit = Integer.Parse(reader.GetAttribute(ATTR_LOWERLIMIT2))
                            tmpOut.Dim2UpperLimit = Integer.Parse(reader.GetAttribute(ATTR_UPPERLIMIT2))
                            If tmpOut.NumDimensions > 0 Then
                                tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.ARRAY
                            Else
                                tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
                                ' As for VariableControl, a scalar response takes its start index
                                ' as its symbol number.
                                tmpOut.SymbolNumber = tmpOut.StartIndex
                            End If
                            Me.SimulationOutputs.Add(tmpOut)
                        End If
                    ElseIf name = ELEMENT_DSTAT Then
                        If reader.HasAttributes Then
                            ' DStat, CStat, Tally, Counter and Output are read the same way and
                            ' differ only in ResponseType. Each is stored as a single element and
                            ' needs a parsable number attribute.
                            tmpOut = New SimulationOutput()
                            tmpOut.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpOut.ResponseName = reader.GetAttribute(ATTR_NAME)
                            tmpOut.ResponseType = SimulationOutput.SimulationOutputType.DSTAT
                            tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
                            tmpOut.SymbolNumber = Integer.Parse(reader.GetAttribute(ATTR_NUMBER))
                            tmpOut.DataType = reader.GetAttribute(ATTR_DATATYPE)
                            ' ProcessID keeps the raw attribute text, which is Nothing when the
                            ' attribute is absent.
                            tmpOut.ProcessID = reader.GetAttribute(ATTR_PROCESSID)
                            Me.SimulationOutputs.Add(tmpOut)
                        End If
                    ElseIf name = ELEMENT_CSTAT Then
                        If reader.HasAttributes Then
                            tmpOut = New SimulationOutput()
                            tmpOut.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpOut.ResponseName = reader.GetAttribute(ATTR_NAME)
                            tmpOut.ResponseType = SimulationOutput.SimulationOutputType.CSTAT
                            tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
                            tmpOut.SymbolNumber = Integer.Parse(reader.GetAttribute(ATTR_NUMBER))
                            tmpOut.DataType = reader.GetAttribute(ATTR_DATATYPE)
                            tmpOut.ProcessID = reader.GetAttribute(ATTR_PROCESSID)
                            Me.SimulationOutputs.Add(tmpOut)
                        End If
                    ElseIf name = ELEMENT_TALLY Then
                        If reader.HasAttributes Then
                            tmpOut = New SimulationOutput()
                            tmpOut.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpOut.ResponseName = reader.GetAttribute(ATTR_NAME)
                            tmpOut.ResponseType = SimulationOutput.SimulationOutputType.TALLY
                            tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
                            tmpOut.SymbolNumber = Integer.Parse(reader.GetAttribute(ATTR_NUMBER))
                            tmpOut.DataType = reader.GetAttribute(ATTR_DATATYPE)
                            tmpOut.ProcessID = reader.GetAttribute(ATTR_PROCESSID)
                            Me.SimulationOutputs.Add(tmpOut)
                        End If
                    ElseIf name = ELEMENT_COUNTER Then
                        If reader.HasAttributes Then
                            tmpOut = New SimulationOutput()
                            tmpOut.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpOut.ResponseName = reader.GetAttribute(ATTR_NAME)
                            tmpOut.ResponseType = SimulationOutput.SimulationOutputType.COUNTER
                            tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
                            tmpOut.SymbolNumber = Integer.Parse(reader.GetAttribute(ATTR_NUMBER))
                            tmpOut.DataType = reader.GetAttribute(ATTR_DATATYPE)
                            tmpOut.ProcessID = reader.GetAttribute(ATTR_PROCESSID)
                            Me.SimulationOutputs.Add(tmpOut)
                        End If
                    ElseIf name = ELEMENT_OUTPUT Then
                        If reader.HasAttributes Then
                            tmpOut = New SimulationOutput()
                            tmpOut.Category = reader.GetAttribute(ATTR_CATEGORY)
                            tmpOut.ResponseName = reader.GetAttribute(ATTR_NAME)
                            tmpOut.ResponseType = SimulationOutput.SimulationOutputType.OUTPUT
                            tmpOut.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
                            tmpOut.SymbolNumber = Integer.Parse(reader.GetAttribute(ATTR_NUMBER))
                            tmpOut.DataType = reader.GetAttribute(ATTR_DATATYPE)
                            tmpOut.ProcessID = reader.GetAttribute(ATTR_PROCESSID)
                            Me.SimulationOutputs.Add(tmpOut)
                        End If
                    End If
                End If
            Loop

        Catch Exc As Exception
            ' Nothing added before the failure is rolled back, so the collections may hold a
            ' partial read.
            OptQuestEx.ShowException(Exc)
        End Try
    End Sub
End Class
