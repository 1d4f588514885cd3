' Imports an optimization problem from a line-oriented text file into a ProblemDefinition.
' ReadVB6File checks the first line for a marker, then runs the section readers in a fixed order
' on one StreamReader: variables, linear constraints, objective plus requirements, then options.
' Each reader must therefore leave the stream at the start of the next section. Most sections
' start with a count line followed by that many comma-separated records. Constraint names share
' one running counter, used by both CreateConstraint and CreateRequirement. Helpers show
' exceptions and carry on, so a malformed record keeps whatever was filled before the failure and
' the import continues.
Imports System.IO
Imports QualaVan.OptQuestNET
Imports System.Resources
Imports System.Reflection

Public Class VB6File

#Region "CONSTANTS"
    ''' <summary>
    ''' The first line only has to contain this text somewhere, not start with it.
    ''' </summary>
    Private Const PRODUCTNAME As String = "Arena Model"
    Private Const RESOURCE As String = "Resource"
    Private Const DISCRETE As String = "Discrete"
    Private Const MAXIMIZE As String = "Maximize"
    Private Const OUTPUT As String = "Output"
    Private Const TALLY As String = "Tally"
    Private Const COUNTER As String = "Counter"
    Private Const DSTAT As String = "Dstat"
    Private Const VARIABLE As String = "Variable"
    ''' <summary>
    ''' Marks the line just before the options block; ReadOptions skips ahead to it.
    ''' </summary>
    Private Const ASTERISKS As String = "****"

#End Region


    ''' <summary>
    ''' Counter appended to generated constraint names. It starts at 1 for each VB6File instance and
    ''' grows by one for every constraint added, whether linear or from a requirement.
    ''' </summary>
    Private _constraintIndex As Integer = 1

#Region "Localized Strings Handling"
    'Definitions to handle local language strings for dynamically
    'created objects
    Protected ReadOnly Property MyStrings() As String
        Get
            ' Base name handed to ResourceManager; it must match the embedded resource name, or
            ' GetString for the constraint prefix fails.
            Return "QualaVan.OptQuestNETApp.ArenaVB6Strings"
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Public entry point to read input from an Arena VB6 opt file
    ''' </summary>
    ''' <param name="filePath">Path of the opt file</param>
    ''' <param name="problem">Problem definition to fill</param>
    Public Sub ReadVB6File( _
        ByVal filePath As String, _
        ByVal problem As ProblemDefinition)

        ' Declared outside the Try so that the Finally block can close the reader even when
        ' opening or parsing fails.
        Dim srVB6 As StreamReader = Nothing
        Try
            Dim line As String
            srVB6 = New StreamReader(filePath)
            line = srVB6.ReadLine

            ' An empty file makes ReadLine return Nothing, so IndexOf throws; that exception goes
            ' through the same Catch as the marker check.
            If line.IndexOf(PRODUCTNAME) < 0 Then
                Dim ex As New Exception("This does not appear to be a valid Arena optimization file")
                Throw ex
            End If
            ' Flags the problem as loaded from this file format before any section is parsed.
            problem.VB6OptFile = True

            ' read the variables
            ReadVariables(srVB6, problem)

            ' read the constraints
            ReadConstraints(srVB6, problem)

            ' read objective and requirements
            ReadObjectiveAndRequirements(srVB6, problem)

            ' read option values
            ReadOptions(srVB6, problem)

            ' The Finally block closes the reader again, which has no further effect on an already
            ' closed StreamReader.
            srVB6.Close()
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
            ' After the message is shown, the exception is rethrown so the caller knows the import
            ' failed and the problem may be half filled.
            Throw ex
        Finally
            If srVB6 IsNot Nothing Then srVB6.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads a count line and then exactly that many variable records. A count of 0 or less reads
    ''' nothing more. If the count fails to parse, that line is still consumed and the constraint
    ''' reader starts on the next one.
    ''' </summary>
    Private Sub ReadVariables(ByVal sr As StreamReader, _
                              ByVal problem As ProblemDefinition)
        Try
            Dim line As String = sr.ReadLine
            Dim numVar As Integer = Convert.ToInt32(line)
            For i As Integer = 0 To numVar - 1
                line = sr.ReadLine
                CreateVariable(line, problem)
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A record holds: name, type, lower bound, suggested value, upper bound and kind. The variable
    ''' is added to the problem before parsing starts, so a failure part way leaves a partly filled
    ''' variable in the list.
    ''' </summary>
    Private Sub CreateVariable(ByVal line As String, ByVal problem As ProblemDefinition)
        Dim pos As Integer = 0
        Dim subLine As String
        Try
            Dim varIndex As Integer
            Dim numDim As Integer
            Dim decisionVar As DecisionVariable = problem.AddVariable
            decisionVar.SimulationVar = New SimulationVariable
            ' The search for the name-ending comma starts after any closing bracket, so the comma
            ' in a two-index name such as Buf[2,3] is not taken as the field separator.
            pos = line.IndexOf("]")
            ' With no bracket, IndexOf gives -1; clamping to 0 makes the comma search start at the
            ' beginning of the line.
            pos = Math.Max(pos, 0)
            varIndex = line.IndexOf(",", pos)
            subLine = line.Substring(0, varIndex)
            decisionVar.Name = subLine.Trim

            ' The properties are passed ByRef, so Visual Basic copies the parsed results back into
            ' ControlName, Dim1 and Dim2 after the call.
            ParseIndexedName(decisionVar.Name, decisionVar.SimulationVar.ControlName, _
                             decisionVar.SimulationVar.Dim1, decisionVar.SimulationVar.Dim2)
            ' A value of -1 marks an absent index, so both negative means a scalar and only Dim2
            ' negative means a one-dimensional element.
            If (decisionVar.SimulationVar.Dim1 < 0 And decisionVar.SimulationVar.Dim2 < 0) Then
                numDim = 0
            ElseIf (decisionVar.SimulationVar.Dim2 < 0) Then
                numDim = 1
            Else
                numDim = 2
            End If

            decisionVar.SimulationVar.NumDimensions = numDim
            If (numDim = 0) Then
                decisionVar.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.SINGLEELEMENT
            Else
                decisionVar.SimulationVar.ArrayType = SimulationVariable.ArenaVarElementType.ARRAYELEMENT
            End If

            pos = varIndex + 1
            varIndex = line.IndexOf(",", pos)
            subLine = line.Substring(pos, varIndex - pos)
            ' Any type field containing the resource keyword makes a resource control; every other
            ' text is treated as a plain variable.
            If subLine.IndexOf(RESOURCE) >= 0 Then
                decisionVar.SimulationVar.ControlType = SimulationVariable.SimulationVariableType.RESOURCE
            Else
                decisionVar.SimulationVar.ControlType = SimulationVariable.SimulationVariableType.VARIABLE
            End If

            pos = varIndex + 1
            varIndex = line.IndexOf(",", pos)
            subLine = line.Substring(pos, varIndex - pos)
            decisionVar.LowerBound = Convert.ToDouble(subLine)

            pos = varIndex + 1
            ' An empty or unparsable suggested value falls back to the lower bound instead of
            ' failing the whole record.
            Try
                varIndex = line.IndexOf(",", pos)
                subLine = line.Substring(pos, varIndex - pos)
                decisionVar.SuggestedValue = Convert.ToDouble(subLine)
            Catch ex As Exception
                decisionVar.SuggestedValue = decisionVar.LowerBound
            End Try

            pos = varIndex + 1
            varIndex = line.IndexOf(",", pos)
            subLine = line.Substring(pos, varIndex - pos)
            decisionVar.UpperBound = Convert.ToDouble(subLine)

            pos = varIndex + 1
            subLine = line.Substring(pos)
            ' For a discrete variable the step size sits between the parentheses at the end of the
            ' record. For " Discrete (2)", length 13 and "(" at 10 give dLen 13-10-2 = 1, so
            ' Substring(11, 1) yields "2". This assumes ")" is the last character.
            If subLine.IndexOf(DISCRETE) >= 0 Then
                decisionVar.Type = DecisionVariable.VariableType.VARDISCRETE
                pos = subLine.IndexOf("(")
                Dim dLen As Integer = subLine.Length - pos - 2
                subLine = subLine.Substring(pos + 1, dLen)
                decisionVar.DiscreteStepSize = Convert.ToDouble(subLine)
            Else
                decisionVar.Type = DecisionVariable.VariableType.VARCONTINUOUS
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Splits "Buf[2,3]" into name "Buf" with indexes 2 and 3, and "Buf[4]" into "Buf" with 4 and
    ''' -1. A name without "[" is returned whole with both indexes set to -1.
    ''' </summary>
    Private Sub ParseIndexedName(ByVal varName As String, _
            ByRef name As String, ByRef index1 As Integer, ByRef index2 As Integer)
        Try
            Dim index As Integer
            Dim txt As String
            Dim comma As Integer
            Dim rBrace As Integer

            index = varName.IndexOf("[")
            If index = -1 Then
                name = varName
                index1 = -1
                index2 = -1
            Else
                name = varName.Substring(0, index)
                name = name.Trim
                ' The comma search starts at "[", so any comma before the bracket is never taken
                ' as the index separator.
                comma = varName.IndexOf(",", index)
                rBrace = varName.IndexOf("]")
                If (comma > 0) Then
                    ' For "Buf[2,3]": "[" is at 3, the comma at 5 and "]" at 7, so Substring(4, 1)
                    ' = "2" and Substring(6, 1) = "3".
                    txt = varName.Substring(index + 1, comma - index - 1)
                    index1 = Convert.ToInt32(txt)
                    txt = varName.Substring(comma + 1, rBrace - comma - 1)
                    index2 = Convert.ToInt32(txt)
                Else
                    index2 = -1
                    txt = varName.Substring(index + 1, rBrace - index - 1)
                    index1 = Convert.ToInt32(txt)
                End If
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as ReadVariables, but each record becomes one linear constraint.
    ''' </summary>
    Private Sub ReadConstraints(ByVal sr As StreamReader, _
                                ByVal problem As ProblemDefinition)
        Try
            Dim line As String = sr.ReadLine
            Dim numConstr As Integer = Convert.ToInt32(line)
            For i As Integer = 0 To numConstr - 1
                line = sr.ReadLine
                CreateConstraint(line, problem)
            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A record has one coefficient field for each included decision variable, in DecisionVars
    ''' order, then a sense character, a separator character and the right-hand side. For example,
    ''' with X and Y both included, "3,,&lt;,10" gives coefficient 3 for X, skips Y's empty field,
    ''' reads "&lt;" at offset 3 and "10" from offset 5.
    ''' </summary>
    Private Sub CreateConstraint(ByVal line As String, ByVal problem As ProblemDefinition)
        Dim constr As Constraint
        Dim pos As Integer = 0
        Dim expr As String = ""
        Dim coef As String
        Dim index As Integer = 0
        Dim sense As String
        Try
            ' create the resource manager for localized strings
            Dim rm As New ResourceManager(MyStrings, Me.GetType.Assembly)

            For i As Integer = 0 To problem.DecisionVars.Count - 1
                ' Excluded variables have no field in the record, so none is consumed for them.
                ' The variable list must therefore already match the file, which ReadVariables
                ' ensures by running first.
                If problem.DecisionVars(i).Included Then
                    index = line.IndexOf(",", pos)
                    coef = line.Substring(pos, index - pos)
                    pos = index + 1
                    If coef.Length <> 0 Then
                        expr = expr & coef & " * " & problem.DecisionVars(i).BracketedName & _
                               " + "
                    End If
                End If
            Next
            ' remove the last " + " from the string
            expr = expr.Remove(expr.Length - 3, 3)

            ' If every coefficient was empty, expr is empty and the preceding Remove throws, so no
            ' constraint is added for that record.
            sense = line.Substring(pos, 1)
            ' "<" maps to "<=" and "=" to "="; any other character is treated as ">=".
            If sense.IndexOf("<") > -1 Then
                expr = expr & "<="
            ElseIf sense.IndexOf("=") > -1 Then
                expr = expr & "="
            Else
                expr = expr & ">="
            End If

            ' Skips the sense character and the one separator after it, leaving only the
            ' right-hand side.
            pos = pos + 2
            expr = expr & line.Substring(pos)

            constr = problem.AddConstraint
            ' The name is the localized prefix followed by the counter, so the third constraint
            ' created gets the prefix followed by "3".
            constr.Name = rm.GetString("STR_CONSTRAINT") & _constraintIndex.ToString
            _constraintIndex += 1
            constr.LinearExpression = True
            constr.Expression = expr
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The first line sets the direction: Maximize if it contains the keyword, otherwise minimize.
    ''' Next comes a response count. The first response record becomes the objective's output
    ''' variable, and each remaining record becomes a requirement.
    ''' </summary>
    Private Sub ReadObjectiveAndRequirements(ByVal sr As StreamReader, _
                                               ByVal problem As ProblemDefinition)
        Try
            Dim line As String = sr.ReadLine()
            Dim maxim As Boolean
            If (line.IndexOf(MAXIMIZE) >= 0) Then
                maxim = True
            Else
                maxim = False
            End If

            line = sr.ReadLine()
            Dim numResp As Integer = Convert.ToInt32(line)
            ' With no responses, no objective is created and no response lines are consumed.
            If numResp = 0 Then Exit Sub
            Dim theObjective As Objective = problem.AddObjective()
            theObjective.Maximize = maxim

            Dim index As Integer = 0
            Dim subLine As String
            Dim outputVar As OutputVariable

            line = sr.ReadLine()

            index = line.IndexOf(",")
            subLine = line.Substring(0, index)

            outputVar = problem.AddOutputVariable()
            outputVar.Name = subLine.Trim

            outputVar.SimulationOutput = New SimulationOutput
            FillOutputVariable(outputVar.Name, outputVar.SimulationOutput)
            ' The objective refers to the response by its bracketed name, so the output variable
            ' has to be added before the expression is set.
            theObjective.Expression = outputVar.BracketedName

            index = index + 1
            Dim index2 As Integer = line.IndexOf(",", index)
            subLine = line.Substring(index, index2 - index)

            ' The type word follows the first double space in the second field; everything after
            ' it, trimmed, is matched against the known output types.
            index = subLine.IndexOf("  ")
            subLine = subLine.Substring(index)
            subLine = subLine.Trim

            outputVar.SimulationOutput.ResponseType = SimOutputTypeFromText(subLine)

            ' The objective used one of the counted responses, so only the rest are read as
            ' requirements.
            numResp -= 1
            For i As Integer = 0 To numResp - 1
                line = sr.ReadLine()
                CreateRequirement(line, problem)

            Next
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A record holds: name, type, low value, high value, and optionally a curve flag and a point
    ''' count. A curve flag of 1 or -1 creates one curve constraint over the points. Otherwise each
    ''' non-empty bound becomes its own constraint.
    ''' </summary>
    Private Sub CreateRequirement(ByVal line As String, _
                                  ByVal problem As ProblemDefinition)
        Dim pos As Integer = 0
        Dim constr As Constraint
        Dim subLine As String
        Dim outVar As OutputVariable
        Dim lowVal As String = ""
        Dim highVal As String = ""
        Try
            ' create the resource manager for localized strings
            Dim rm As New ResourceManager(MyStrings, Me.GetType.Assembly)

            outVar = problem.AddOutputVariable()
            outVar.SimulationOutput = New SimulationOutput()

            ' Same bracket-aware name split as for variables, so two-index response names keep
            ' their inner comma.
            pos = line.IndexOf("]")
            pos = Math.Max(pos, 0)
            Dim varIndex As Integer = line.IndexOf(",", pos)
            subLine = line.Substring(0, varIndex)
            outVar.Name = subLine.Trim
            FillOutputVariable(outVar.Name, outVar.SimulationOutput)

            Dim nlines As Integer = 0
            Dim numpts As Integer
            Dim hasMin As Boolean = False
            Dim hasMax As Boolean = False

            pos = varIndex + 1
            varIndex = line.IndexOf(",", pos)
            subLine = line.Substring(pos, varIndex - pos)
            pos = subLine.IndexOf("  ")
            subLine = subLine.Substring(pos)
            subLine = subLine.Trim
            outVar.SimulationOutput.ResponseType = SimOutputTypeFromText(subLine)

            pos = varIndex + 1
            varIndex = line.IndexOf(",", pos)
            subLine = line.Substring(pos, varIndex - pos)
            ' A non-zero Length converts to True, so only non-empty fields are kept.
            If subLine.Length Then lowVal = subLine

            pos = varIndex + 1
            varIndex = line.IndexOf(",", pos)
            ' When no comma follows, the high value is the last field and the curve fields are
            ' absent.
            If varIndex < 0 Then
                subLine = line.Substring(pos)
            Else
                subLine = line.Substring(pos, varIndex - pos)
            End If
            If subLine.Length Then highVal = subLine

            If varIndex > -1 Then
                ' get the number of lines
                pos = varIndex + 1
                varIndex = line.IndexOf(",", pos)
                subLine = line.Substring(pos, varIndex - pos)
                If subLine.Length Then
                    nlines = Convert.ToInt32(subLine)
                    ' 1 selects a rising curve from low to high and -1 a falling curve from high
                    ' to low; any other value means plain bounds.
                    If nlines = 1 Then
                        hasMin = True
                    ElseIf nlines = -1 Then
                        hasMax = True
                    Else
                        hasMax = False
                        hasMin = False
                    End If
                End If

                ' get the number of points
                pos = varIndex + 1
                subLine = line.Substring(pos)
                If subLine.Length Then
                    numpts = Convert.ToInt32(subLine)
                End If
            End If

            If hasMin Or hasMax Then
                constr = problem.AddConstraint
                constr.Name = rm.GetString("STR_CONSTRAINT") & _constraintIndex.ToString
                _constraintIndex += 1
                constr.LinearExpression = False
                Dim vMin As Double = Convert.ToDouble(lowVal)
                Dim vMax As Double = Convert.ToDouble(highVal)
                ' The step spaces numpts values evenly. With low 10, high 20 and 3 points the step
                ' is 5, giving "(10, 15, 20)" for a rising curve and "(20, 15, 10)" for a falling
                ' one. With 1 point the loop does not run, so the list holds a single value.
                Dim incr As Double = (vMax - vMin) / (numpts - 1)
                If hasMax Then
                    Dim vs As Double = vMax
                    constr.Expression = "(" & vs.ToString
                    For i As Integer = 0 To (numpts - 2)
                        vs -= incr
                        constr.Expression &= ", " & vs.ToString
                    Next
                    constr.Expression &= ") <= [" & outVar.Name & "]"
                Else
                    Dim vs As Double = vMin
                    constr.Expression = "(" & vs.ToString
                    For i As Integer = 0 To (numpts - 2)
                        vs += incr
                        constr.Expression &= ", " & vs.ToString
                    Next
                    constr.Expression &= ") <= [" & outVar.Name & "]"
                End If
            Else
                ' Without a curve, a low value gives "low <= [name]" and a high value gives
                ' "[name] <= high". Each becomes a separate constraint, so both bounds produce two
                ' constraints.
                If lowVal Is Nothing OrElse lowVal.Length <= 0 Then
                    ' ignored
                Else
                    constr = problem.AddConstraint
                    constr.Name = rm.GetString("STR_CONSTRAINT") & _constraintIndex.ToString
                    _constraintIndex += 1
                    constr.LinearExpression = False
                    constr.Expression = lowVal & " <= "
                    constr.Expression &= "[" & outVar.Name & "]"
                End If

                If highVal Is Nothing OrElse highVal.Length <= 0 Then
                    ' ignored
                Else
                    constr = problem.AddConstraint
                    constr.Name = rm.GetString("STR_CONSTRAINT") & _constraintIndex.ToString
                    _constraintIndex += 1
                    constr.LinearExpression = False
                    constr.Expression &= "[" & outVar.Name & "]"
                    constr.Expression &= " <= " & highVal
                End If
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the response's name and indexes from a possibly indexed name, then derives the
    ''' dimension count and element type the same way CreateVariable does.
    ''' </summary>
    Private Sub FillOutputVariable(ByVal fullName As String, ByVal simvar As SimulationOutput)
        Try

            ParseIndexedName(fullName, simvar.ResponseName, _
                             simvar.Dim1, simvar.Dim2)
            Dim numDim As Integer
            If (simvar.Dim1 < 0 AndAlso simvar.Dim2 < 0) Then
                numDim = 0
            ElseIf (simvar.Dim2 < 0) Then
                numDim = 1
            Else
                numDim = 2
            End If

            simvar.NumDimensions = numDim
            If (numDim = 0) Then
                simvar.ArrayType = SimulationOutput.ArenaOutElementType.SINGLEELEMENT
            Else
                simvar.ArrayType = SimulationOutput.ArenaOutElementType.ARRAYELEMENT
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The match is exact and case-sensitive against the five known words; anything else maps to
    ''' UNKNOWN.
    ''' </summary>
    Private Function SimOutputTypeFromText(ByVal text As String) _
        As SimulationOutput.SimulationOutputType

        Try
            If (String.Compare(text, OUTPUT) = 0) Then
                Return SimulationOutput.SimulationOutputType.OUTPUT
            End If
            If (String.Compare(text, TALLY) = 0) Then
                Return SimulationOutput.SimulationOutputType.TALLY
            End If
            If (String.Compare(text, COUNTER) = 0) Then
                Return SimulationOutput.SimulationOutputType.COUNTER
            End If
            If (String.Compare(text, DSTAT) = 0) Then
                Return SimulationOutput.SimulationOutputType.DSTAT
            End If
            If (String.Compare(text, VARIABLE) = 0) Then
                Return SimulationOutput.SimulationOutputType.VARIABLE
            End If
            Return SimulationOutput.SimulationOutputType.UNKNOWN
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Everything after the objective section up to the asterisk line is skipped. After that marker
    ''' the option values are read by fixed line position, so each skip below must match the file's
    ''' layout.
    ''' </summary>
    Private Sub ReadOptions(ByVal sr As StreamReader, ByVal problem As ProblemDefinition)
        Dim line As String
        Dim myint As Integer
        Try
            ' skip everything until the beginning of the options
            Do While sr.Peek >= 0
                line = sr.ReadLine()
                ' IndexOf > 0 requires the asterisks to appear after the first character; a line
                ' that begins with them does not stop the scan.
                If line.IndexOf(ASTERISKS) > 0 Then Exit Do
            Loop

            ' if the rest of the stream is empty, return; the file doesn't contain options
            If sr.Peek <= 0 Then Exit Sub

            ' skip 4 lines
            line = sr.ReadLine()
            ' These reads only move past lines whose contents are not used.
            line = sr.ReadLine()
            line = sr.ReadLine()
            line = sr.ReadLine()

            ' read automatic stop flag
            line = sr.ReadLine()
            ' Any line containing "True" turns automatic stopping on; every other line turns it
            ' off.
            If line.IndexOf("True") >= 0 Then
                problem.Options.AutoStop = True
            Else
                problem.Options.AutoStop = False
            End If

            ' skip 3 lines
            line = sr.ReadLine()
            line = sr.ReadLine()
            line = sr.ReadLine()

            ' read gap tolerance
            line = sr.ReadLine()
            problem.Options.Tolerance = Convert.ToDouble(line)

            ' read the type of error control
            line = sr.ReadLine()
            ' Any positive value selects varying replications; zero or a negative value selects a
            ' fixed count.
            If Convert.ToDouble(line) > 0 Then
                problem.Options.ErrorControl = Options.ErrorControlType.VARYREPLICATIONS
            Else
                problem.Options.ErrorControl = Options.ErrorControlType.FIXEDREPLICATIONS
            End If

            ' read the confidence error control
            line = sr.ReadLine()
            ' The file stores a percentage, so 5 becomes 0.05.
            problem.Options.ConfidenctErrorPct = Convert.ToDouble(line) / 100.0

            ' skip a line
            line = sr.ReadLine()

            ' get the min/max replications
            line = sr.ReadLine()
            myint = Convert.ToInt32(line)
            ' The same value, raised to at least 3, sets both the fixed and the minimum
            ' replication counts; for example 2 becomes 3.
            myint = Math.Max(3, myint)
            problem.Options.NumFixedReplications = myint
            problem.Options.NumMinimumReplications = myint

            ' skip a line
            line = sr.ReadLine()
            line = sr.ReadLine()
            myint = Convert.ToInt32(line)
            ' Maximum replications are raised to at least 6, so 4 becomes 6; this value is not
            ' compared with the minimum.
            myint = Math.Max(6, myint)
            problem.Options.NumMaximumReplications = myint

            ' If the termination options were nicely defined, then set the manual stop
            ' button to last iteration.  This can be reset by the user by undoing
            ' this and selecting manual stop in options.
            If Not problem.Options.AutoStop AndAlso Not problem.Options.IterationCountStop Then
                ' This reader never sets IterationCountStop, so whether manual stop is turned on
                ' depends on its existing value and on the auto-stop flag read above.
                problem.Options.ManualStop = True
            End If

        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
End Class
