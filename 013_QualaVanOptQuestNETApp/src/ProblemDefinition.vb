' Holds one optimization problem as an object graph that can be written to and read from XML. The
' graph has decision variables, output variables, constraints, objectives, suggested solutions and
' options, each kept in its own public collection. Most methods add, copy, delete, find, count,
' sort or validate entries; they pass any exception to OptQuestEx.ShowException and then return
' Nothing, False or 0. Change tracking combines a private flag, which deletions set, with each
' contained object's own Modified flag. The validation and feasibility checks build a fresh
' Optimization over this instance, so they see the collections as they are at the moment of the
' call.
Option Strict On
Option Explicit On 

Imports System.Xml.Serialization
Imports com.qualavan.optquest

''' <summary>
''' XmlSerializer writes public fields and public read/write properties that are not marked
''' XmlIgnore. So the five collections, Options, Debug, ModelName and ResultsFile go into the
''' document, and the read-only summaries such as IsEmpty and Modified are skipped.
''' </summary>
<XmlRoot("ProblemDefinition")> Public Class ProblemDefinition
    Dim _ModelName As String
    Dim _LoadFailed As Boolean
    Dim _VB6OptFile As Boolean
    ''' <summary>
    ''' In this class only the five Delete methods set this to True. Additions and edits show up
    ''' through the Modified flags of the contained objects instead.
    ''' </summary>
    Dim _Modified As Boolean
    Dim _VaryingBoundsConstraint As COptQuestStringConstraint
    Public DecisionVars As New DecisionVariableCollection()
    Public OutputVars As New OutputVariableCollection()
    Public Constraints As New ConstraintCollection()
    Public Objectives As New ObjectiveCollection()
    Public SuggestedSolutions As New SuggesetedSolutionCollection()
    Public Options As New Options()

    Private _ResultsFile As String

    Private _Debug As Boolean

    ''' <summary>
    ''' The field initializers have already created the collections and Options when this body runs.
    ''' _ResultsFile is left as Nothing.
    ''' </summary>
    Public Sub New()
        _ModelName = ""
        Debug = False
        _LoadFailed = False
        _VB6OptFile = False
        _Modified = False
        _VaryingBoundsConstraint = Nothing
    End Sub

    Public Property Debug() As Boolean
        Get
            Debug = _Debug
        End Get
        Set(ByVal Value As Boolean)
            _Debug = Value
        End Set
    End Property


    Public Property ModelName() As String
        Get
            ModelName = _ModelName
        End Get
        Set(ByVal Value As String)
            _ModelName = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts every entry whether or not it is Included, and ignores SuggestedSolutions and
    ''' Options. A problem that holds only suggested solutions therefore still reports itself as
    ''' empty.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            If Not DecisionVars.Count > 0 Then
                If Not OutputVars.Count > 0 Then
                    If Not Constraints.Count > 0 Then
                        If Not Objectives.Count > 0 Then
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        End Get
    End Property


    ''' <summary>
    ''' Because this is XmlIgnore, it lives only in memory. A deserialized instance keeps the False
    ''' that the parameterless constructor set.
    ''' </summary>
    <XmlIgnore()> Public Property LoadFailed() As Boolean
        Get
            LoadFailed = _LoadFailed
        End Get
        Set(ByVal Value As Boolean)
            _LoadFailed = Value
        End Set
    End Property

    <XmlIgnore()> Public Property VB6OptFile() As Boolean
        Get
            Return _VB6OptFile
        End Get
        Set(ByVal Value As Boolean)
            _VB6OptFile = Value
        End Set
    End Property
    <XmlIgnore()> Public Property VaryingBoundsConstraint() As COptQuestStringConstraint
        Get
            Return _VaryingBoundsConstraint
        End Get
        Set(ByVal Value As COptQuestStringConstraint)
            _VaryingBoundsConstraint = Value
        End Set
    End Property


    ''' <summary>
    ''' Counts only the solutions marked Included, so three solutions with two included give 2.
    ''' ValidOptions uses this count to decide whether running suggested solutions makes sense.
    ''' </summary>
    Public ReadOnly Property NumUserSolutions() As Integer
        Get
            Dim sol As SuggestedSolution
            Dim num As Integer = 0
            For Each sol In SuggestedSolutions
                If sol.Included Then
                    num += 1
                End If
            Next sol
            Return num
        End Get
    End Property

    Public Property ResultsFile() As String
        Get
            Return _ResultsFile
        End Get
        Set(ByVal Value As String)
            _ResultsFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True at the first dirty item found, checking the deletion flag, then variables,
    ''' outputs, constraints, solutions, objectives and Options. The order does not change the
    ''' result. The SuggestedValue flags inside each solution are not read here, although
    ''' ClearModifiedStatus resets them.
    ''' </summary>
    Public ReadOnly Property Modified() As Boolean
        Get
            If _Modified Then Return True
            If VariablesModified() Then Return True
            Dim outVar As OutputVariable
            For Each outVar In OutputVars
                If outVar.Modified Then Return True
            Next outVar
            If ConstraintsModified() Then Return True
            Dim sol As SuggestedSolution
            For Each sol In SuggestedSolutions
                If sol.Modified Then Return True
            Next sol
            Dim obj As Objective
            For Each obj In Objectives
                If obj.Modified Then Return True
            Next obj
            If Options.Modified Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Looks only at the decision variables' own flags and not at _Modified, so deleting a variable
    ''' does not make this return True.
    ''' </summary>
    Public Function VariablesModified() As Boolean

        Dim var As DecisionVariable

        For Each var In DecisionVars
            If var.Modified Then Return True
        Next var

        Return False

    End Function

    ''' <summary>
    ''' Like VariablesModified, this reads only the constraints' flags; a deleted constraint is
    ''' reflected only through _Modified.
    ''' </summary>
    Public Function ConstraintsModified() As Boolean

        Dim cons As Constraint

        For Each cons In Constraints
            If cons.Modified Then Return True
        Next cons

        Return False

    End Function


    ''' <summary>
    ''' Resets the private flag and every Modified flag that the Modified property reads, so
    ''' Modified returns False right after this call until something changes again.
    ''' </summary>
    Public Sub ClearModifiedStatus()

        _Modified = False

        Dim cons As Constraint
        Dim obj As Objective
        Dim outVar As OutputVariable

        Dim sol As SuggestedSolution
        Dim sugVal As SuggestedValue

        Dim var As DecisionVariable

        For Each var In DecisionVars
            var.Modified = False
        Next var

        For Each outVar In OutputVars
            outVar.Modified = False
        Next outVar

        For Each cons In Constraints
            cons.Modified = False
        Next cons

        For Each sol In SuggestedSolutions
            sol.Modified = False
            ' The values inside each solution are reset as well, one level deeper than the
            ' Modified property looks.
            For Each sugVal In sol.SuggestedValues
                sugVal.Modified = False
            Next sugVal
        Next sol

        For Each obj In Objectives
            obj.Modified = False
        Next obj

        Options.Modified = False
    End Sub


    ''' <summary>
    ''' Returns the new variable already placed at the end of DecisionVars. If an exception occurs,
    ''' it is shown and the method returns Nothing.
    ''' </summary>
    Public Function AddVariable() As DecisionVariable

        Try
            Dim var As DecisionVariable
            var = New DecisionVariable()
            ' This runs before Add so that the new variable is never compared with itself, which
            ' would otherwise push its ID up forever.
            MakeUniqueID(var)
            DecisionVars.Add(var)
            Return var
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Raises newVar.VarID until no variable in DecisionVars shares it, so the result is the first
    ''' free value at or above the starting ID, not necessarily one above the maximum.
    ''' </summary>
    Protected Sub MakeUniqueID(ByVal newVar As DecisionVariable)

        Try
            Dim varIDreset As Boolean = True
            Dim var As DecisionVariable

            ' After any bump, the whole list is scanned again, because the raised ID may now clash
            ' with an entry checked earlier. For example, with existing IDs 2 and 1 and a new ID
            ' of 1, the second entry raises it to 2, the rescan raises it to 3, and a third pass
            ' finds no clash.
            Do While varIDreset
                varIDreset = False
                For Each var In DecisionVars
                    While var.VarID = newVar.VarID
                        varIDreset = True
                        newVar.VarID = newVar.VarID + 1
                    End While
                Next var
            Loop

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub


    ''' <summary>
    ''' The copy constructor builds the new variable, which is appended without the MakeUniqueID
    ''' step that AddVariable performs, so its VarID is whatever that constructor gives it.
    ''' </summary>
    Public Function CopyVariable(ByVal original As DecisionVariable) As DecisionVariable

        Try
            Dim newVar As DecisionVariable
            newVar = New DecisionVariable(original)
            DecisionVars.Add(newVar)
            Return newVar
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Sorts through a temporary DataTable. Each row holds the sort key and a reference to the
    ''' variable, and the ordering follows the DataTable's own string comparison rules.
    ''' </summary>
    Public Sub SortVariablesByName()

        Dim dataCol As DataColumn
        Dim dataTab As New DataTable("Temporary")
        Dim dataRow As DataRow
        Dim var As DecisionVariable
        Dim sortString As String

        Try
            ' With zero or one variable the order cannot change, so the table is never built.
            If DecisionVars.Count <= 1 Then Exit Sub

            dataCol = New DataColumn("name", System.Type.GetType("System.String"))
            dataTab.Columns.Add(dataCol)
            dataCol = New DataColumn("object", System.Type.GetType("System.Object"))
            dataTab.Columns.Add(dataCol)

            For Each var In DecisionVars
                dataRow = dataTab.NewRow()
                ' The key is the linked simulation variable's SortName, not the decision
                ' variable's own Name.
                dataRow(0) = var.SimulationVar.SortName
                dataRow(1) = var
                dataTab.Rows.Add(dataRow)
            Next var

            sortString = "name ASC"
            ' A Nothing filter selects every row, so sortedRows contains each variable exactly
            ' once, in key order.
            Dim sortedRows() As DataRow = dataTab.Select(Nothing, sortString)

            ' The collection is emptied and refilled with the same objects, so references held
            ' elsewhere still point to members of DecisionVars.
            DecisionVars.Clear()

            For Each dataRow In sortedRows
                var = CType(dataRow(1), DecisionVariable)
                DecisionVars.Add(var)
            Next dataRow

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try


    End Sub


    ''' <summary>
    ''' Matches by reference with Is, so an equal but separate object is not removed. If the
    ''' variable is not found, nothing changes and _Modified stays as it was.
    ''' </summary>
    Public Sub DeleteVariable(ByVal theVar As DecisionVariable)
        Try
            Dim var As DecisionVariable
            For Each var In DecisionVars
                If var Is theVar Then
                    DecisionVars.Remove(var)
                    _Modified = True
                    ' Leaving right after Remove keeps the For Each from advancing over the
                    ' collection it has just changed.
                    Exit Sub
                End If
            Next var
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub
    ''' <summary>
    ''' Counts only Included variables. If an exception is shown, the function ends without a Return
    ''' and so yields the Integer default of 0.
    ''' </summary>
    Public Function VariableCount() As Integer

        Dim var As DecisionVariable
        Dim count As Integer = 0
        Try
            For Each var In DecisionVars
                If var.Included Then
                    count += 1
                End If
            Next var

            Return count

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Function

    ''' <summary>
    ''' Excluded variables are never checked, so a list with nothing included is reported as valid.
    ''' </summary>
    Public Function ValidVariables() As Boolean
        Dim var As DecisionVariable

        Try
            For Each var In DecisionVars
                If var.Included Then
                    If Not var.Valid Then Return False
                End If
            Next var

            Return True

        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A variable counts as fixed when its LowerBound is not below its UpperBound; for example,
    ''' bounds 5 and 5 count, while 5 and 6 make the result False. With no included variables the
    ''' result is True.
    ''' </summary>
    Public Function AllFixedValueVariables() As Boolean
        Dim var As DecisionVariable

        Try
            For Each var In DecisionVars
                If var.Included Then
                    If var.LowerBound < var.UpperBound Then Return False
                End If
            Next var

            Return True

        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses String.Compare with its default culture-sensitive, case-sensitive rules. It returns the
    ''' first match in list order, or Nothing when there is no match or an exception was shown.
    ''' </summary>
    Public Function FindVariableByName(ByVal name As String) As DecisionVariable
        Dim var As DecisionVariable

        Try
            For Each var In DecisionVars
                If String.Compare(var.Name, name) = 0 Then
                    Return var
                End If
            Next var

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Matching is left to SimulationVariable.Match on each variable's linked simulation variable,
    ''' and the first hit in list order wins.
    ''' </summary>
    Public Function FindVariable(ByVal simVar As SimulationVariable) As DecisionVariable
        Dim var As DecisionVariable

        Try
            For Each var In DecisionVars
                If var.SimulationVar.Match(simVar) Then
                    Return var
                End If
            Next var

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Appends an unnamed output at the end without setting _Modified.
    ''' </summary>
    Public Function AddOutputVariable() As OutputVariable
        Try
            Dim outVar As OutputVariable
            outVar = New OutputVariable()
            OutputVars.Add(outVar)
            Return outVar
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Places the new output before the first existing entry whose name is less than or equal to
    ''' the new name. With the list b, a, adding c gives c, b, a, and adding ab gives b, ab, a.
    ''' </summary>
    Public Function AddOutputVariable(ByVal name As String) As OutputVariable
        Try
            Dim outVarToAdd As OutputVariable
            outVarToAdd = New OutputVariable()

            outVarToAdd.Name = name

            Dim i As Integer
            Dim currOutVar As OutputVariable
            For i = 0 To OutputVars.Count - 1
                currOutVar = OutputVars.Item(i)
                ' The Not and < operators make this test true when the new name is greater than or
                ' equal to the current name.
                If Not name < currOutVar.Name Then
                    OutputVars.Insert(i, outVarToAdd)
                    Exit For
                End If
            Next i
            ' After a full loop, i equals the old Count, so the output goes at the end; an empty
            ' list gives i = 0 = Count. After Exit For, the insert has raised Count above i, so no
            ' second add happens.
            If i = OutputVars.Count Then OutputVars.Add(outVarToAdd)
            Return outVarToAdd
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matching is delegated to SimulationOutput.Match, and the first match is returned, or
    ''' Nothing.
    ''' </summary>
    Public Function FindOutput(ByVal simOut As SimulationOutput) As OutputVariable
        Dim outVar As OutputVariable

        Try
            For Each outVar In OutputVars
                If outVar.SimulationOutput.Match(simOut) Then
                    Return outVar
                End If
            Next outVar
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Appends a copy built by the OutputVariable copy constructor at the end of OutputVars.
    ''' </summary>
    Public Function CopyOutputVariable(ByVal original As OutputVariable) As OutputVariable

        Try
            Dim newVar As OutputVariable
            newVar = New OutputVariable(original)
            OutputVars.Add(newVar)
            Return newVar
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Same reference match and early exit as DeleteVariable, applied to the outputs.
    ''' </summary>
    Public Sub DeleteOutputVariable(ByVal theVar As OutputVariable)
        Try
            Dim var As OutputVariable
            For Each var In OutputVars
                If var Is theVar Then
                    OutputVars.Remove(var)
                    _Modified = True
                    Exit Sub
                End If
            Next var
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ''' <summary>
    ''' Counts only Included outputs, and returns 0 if an exception was shown.
    ''' </summary>
    Public Function OutputVariableCount() As Integer
        Dim outVar As OutputVariable
        Dim count As Integer = 0
        Try
            For Each outVar In OutputVars
                If outVar.Included Then
                    count += 1
                End If
            Next outVar

            Return count

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Function

    ''' <summary>
    ''' Same DataTable sort as the decision variables, keyed on each output's
    ''' SimulationOutput.SortName.
    ''' </summary>
    Public Sub SortOutputVariablesByName()

        Dim dataCol As DataColumn
        Dim dataTab As New DataTable("Temporary")
        Dim dataRow As DataRow
        Dim var As OutputVariable
        Dim sortString As String

        Try
            If OutputVars.Count <= 1 Then Exit Sub

            dataCol = New DataColumn("name", System.Type.GetType("System.String"))
            dataTab.Columns.Add(dataCol)
            dataCol = New DataColumn("object", System.Type.GetType("System.Object"))
            dataTab.Columns.Add(dataCol)

            For Each var In OutputVars
                dataRow = dataTab.NewRow()
                dataRow(0) = var.SimulationOutput.SortName
                dataRow(1) = var
                dataTab.Rows.Add(dataRow)
            Next var

            sortString = "name ASC"
            Dim sortedRows() As DataRow = dataTab.Select(Nothing, sortString)

            OutputVars.Clear()

            For Each dataRow In sortedRows
                var = CType(dataRow(1), OutputVariable)
                OutputVars.Add(var)
            Next dataRow

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub

    ''' <summary>
    ''' Exact String.Compare match on Name; the first match is returned, or Nothing.
    ''' </summary>
    Public Function FindOutputVariableByName(ByVal name As String) As OutputVariable
        Dim outVar As OutputVariable

        Try
            For Each outVar In OutputVars
                If String.Compare(outVar.Name, name) = 0 Then
                    Return outVar
                End If
            Next outVar

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Appends a new constraint without changing _Modified.
    ''' </summary>
    Public Function AddConstraint() As Constraint
        Try
            Dim con As Constraint
            con = New Constraint()
            Constraints.Add(con)
            Return con
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Removes by reference and sets _Modified, exiting before the For Each can advance over the
    ''' changed list.
    ''' </summary>
    Public Sub DeleteConstraint(ByVal theCon As Constraint)
        Try
            Dim con As Constraint
            For Each con In Constraints
                If con Is theCon Then
                    Constraints.Remove(con)
                    _Modified = True
                    Exit Sub
                End If
            Next con
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ''' <summary>
    ''' Counts only Included constraints; the result is 0 after a shown exception.
    ''' </summary>
    Public Function ConstraintCount() As Integer
        Dim con As Constraint
        Dim num As Integer = 0
        Try
            For Each con In Constraints
                If con.Included Then
                    num += 1
                End If
            Next con

            Return num

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Function

    ''' <summary>
    ''' Relies only on each included constraint's ValidExpression flag. ValidateConstraint is what
    ''' runs the Optimization check.
    ''' </summary>
    Public Function ValidConstraints() As Boolean
        Dim con As Constraint

        Try
            For Each con In Constraints
                If con.Included Then
                    If Not con.ValidExpression Then Return False
                End If
            Next con

            Return True

        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An identity test, so it tells whether this exact object is still in the list, for example
    ''' after a deletion.
    ''' </summary>
    Public Function ConstraintExists(ByVal theCon As Constraint) As Boolean
        Dim con As Constraint

        Try
            For Each con In Constraints
                If con Is theCon Then
                    Return True
                End If
            Next con
            Return False
        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same DataTable sort, keyed on the constraint's own Name.
    ''' </summary>
    Public Sub SortConstraintsByName()

        Dim dataCol As DataColumn
        Dim dataTab As New DataTable("Temporary")
        Dim dataRow As DataRow
        Dim con As Constraint
        Dim sortString As String

        Try
            If Constraints.Count <= 1 Then Exit Sub

            dataCol = New DataColumn("name", System.Type.GetType("System.String"))
            dataTab.Columns.Add(dataCol)
            dataCol = New DataColumn("object", System.Type.GetType("System.Object"))
            dataTab.Columns.Add(dataCol)

            For Each con In Constraints
                dataRow = dataTab.NewRow()
                dataRow(0) = con.Name
                dataRow(1) = con
                dataTab.Rows.Add(dataRow)
            Next con

            sortString = "name ASC"
            Dim sortedRows() As DataRow = dataTab.Select(Nothing, sortString)

            Constraints.Clear()

            For Each dataRow In sortedRows
                con = CType(dataRow(1), Constraint)
                Constraints.Add(con)
            Next dataRow

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try


    End Sub

    ''' <summary>
    ''' True as soon as one included constraint is not linear. It gives False when none is, or when
    ''' an exception is shown, because the catch path falls through to the Boolean default.
    ''' </summary>
    Public Function HasNonLinearConstratint() As Boolean
        Dim cons As Constraint

        Try
            For Each cons In Constraints
                If cons.Included Then
                    If Not cons.LinearExpression Then Return True
                End If
            Next cons

            Return False

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Function

    ''' <summary>
    ''' Appends a new objective. Whether it becomes the active one is left to its own Active flag.
    ''' </summary>
    Public Function AddObjective() As Objective

        Try
            Dim obj As Objective
            obj = New Objective()
            Objectives.Add(obj)
            Return obj
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function
    ''' <summary>
    ''' Removes by reference and sets _Modified, then leaves the For Each at once.
    ''' </summary>
    Public Sub DeleteObjective(ByVal theObj As Objective)
        Try
            Dim obj As Objective
            For Each obj In Objectives
                If obj Is theObj Then
                    Objectives.Remove(obj)
                    _Modified = True
                    Exit Sub
                End If
            Next obj
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first objective in list order whose Active flag is set, or Nothing if none is
    ''' set.
    ''' </summary>
    Public Function ActiveObjective() As Objective

        Dim obj As Objective

        Try
            If Objectives.Count = 0 Then Return Nothing

            For Each obj In Objectives
                If obj.Active Then
                    Return obj
                End If
            Next obj

            Return Nothing

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Calls ActiveObjective twice; with the list unchanged, both calls return the same first
    ''' active objective. A problem without an active objective is invalid.
    ''' </summary>
    Public Function ValidObjective() As Boolean

        Try
            If ActiveObjective() Is Nothing Then
                Return False
            End If

            If Not ActiveObjective().ValidExpression Then
                Return False
            End If

            Return True

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Same DataTable sort, keyed on the objective's Name.
    ''' </summary>
    Public Sub SortObjectivesByName()

        Dim dataCol As DataColumn
        Dim dataTab As New DataTable("Temporary")
        Dim dataRow As DataRow
        Dim obj As Objective
        Dim sortString As String

        Try
            If Objectives.Count <= 1 Then Exit Sub

            dataCol = New DataColumn("name", System.Type.GetType("System.String"))
            dataTab.Columns.Add(dataCol)
            dataCol = New DataColumn("object", System.Type.GetType("System.Object"))
            dataTab.Columns.Add(dataCol)

            For Each obj In Objectives
                dataRow = dataTab.NewRow()
                dataRow(0) = obj.Name
                dataRow(1) = obj
                dataTab.Rows.Add(dataRow)
            Next obj

            sortString = "name ASC"
            Dim sortedRows() As DataRow = dataTab.Select(Nothing, sortString)

            Objectives.Clear()

            For Each dataRow In sortedRows
                obj = CType(dataRow(1), Objective)
                Objectives.Add(obj)
            Next dataRow

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub
    ''' <summary>
    ''' Tests identity by reference, like ConstraintExists.
    ''' </summary>
    Public Function ObjectiveExists(ByVal theObj As Objective) As Boolean
        Dim obj As Objective

        Try
            For Each obj In Objectives
                If obj Is theObj Then
                    Return True
                End If
            Next obj
            Return False
        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same DataTable sort, keyed on the solution's Name.
    ''' </summary>
    Public Sub SortSuggestedSolutionsByName()

        Dim dataCol As DataColumn
        Dim dataTab As New DataTable("Temporary")
        Dim dataRow As DataRow
        Dim suggSol As SuggestedSolution
        Dim sortString As String

        Try
            If SuggestedSolutions.Count <= 1 Then Exit Sub

            dataCol = New DataColumn("name", System.Type.GetType("System.String"))
            dataTab.Columns.Add(dataCol)
            dataCol = New DataColumn("object", System.Type.GetType("System.Object"))
            dataTab.Columns.Add(dataCol)

            For Each suggSol In SuggestedSolutions
                dataRow = dataTab.NewRow()
                dataRow(0) = suggSol.Name
                dataRow(1) = suggSol
                dataTab.Rows.Add(dataRow)
            Next suggSol

            sortString = "name ASC"
            Dim sortedRows() As DataRow = dataTab.Select(Nothing, sortString)

            SuggestedSolutions.Clear()

            For Each dataRow In sortedRows
                suggSol = CType(dataRow(1), SuggestedSolution)
                SuggestedSolutions.Add(suggSol)
            Next dataRow

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try


    End Sub

    ''' <summary>
    ''' Hands this problem's DecisionVars collection to every existing solution, so their DecVars
    ''' match the variables currently held here.
    ''' </summary>
    Public Sub InitSuggestedSolutions()

        Dim suggSol As SuggestedSolution

        Try
            For Each suggSol In SuggestedSolutions
                suggSol.DecVars = DecisionVars
            Next suggSol
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    ''' <summary>
    ''' The new solution is built with this problem's DecisionVars, the same collection
    ''' InitSuggestedSolutions assigns.
    ''' </summary>
    Public Function AddSuggestedSolution() As SuggestedSolution

        Try
            Dim suggSol As SuggestedSolution
            suggSol = New SuggestedSolution(DecisionVars)
            SuggestedSolutions.Add(suggSol)
            Return suggSol
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Appends a copy built by the SuggestedSolution copy constructor from the original.
    ''' </summary>
    Public Function CopySuggestedSolution(ByVal original As SuggestedSolution) As SuggestedSolution

        Try
            Dim newSol As SuggestedSolution
            newSol = New SuggestedSolution(original)
            SuggestedSolutions.Add(newSol)
            Return newSol
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Removes by reference and sets _Modified. Exit For stops the loop right after removal, and
    ''' because nothing follows the loop, the method then returns.
    ''' </summary>
    Public Sub DeleteSuggestedSolution(ByVal theSol As SuggestedSolution)
        Try
            Dim sol As SuggestedSolution
            For Each sol In SuggestedSolutions
                If sol Is theSol Then
                    SuggestedSolutions.Remove(sol)
                    _Modified = True
                    Exit For
                End If
            Next sol
        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Sub

    Public Function SuggestedSolutionExists(ByVal theSol As SuggestedSolution) As Boolean
        Dim sol As SuggestedSolution

        Try
            For Each sol In SuggestedSolutions
                If sol Is theSol Then
                    Return True
                End If
            Next sol
            Return False
        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Compares theSol with every other entry using AreEqual. The entry that is theSol itself,
    ''' matched by reference, is skipped, so a solution already in the list does not count as its
    ''' own duplicate.
    ''' </summary>
    Public Function DuplicateSolution(ByVal theSol As SuggestedSolution) As Boolean
        Dim sol As SuggestedSolution

        Try
            For Each sol In SuggestedSolutions
                If Not (sol Is theSol) Then
                    If sol.AreEqual(theSol) Then Return True
                End If
            Next sol

            Return False

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try
    End Function

    ''' <summary>
    ''' Stops at the first included solution whose Valid is False or that fails ValidBounds; the
    ''' latter is also marked invalid, and that mark persists.
    ''' </summary>
    Public Function ValidUserSolutions() As Boolean
        Dim sol As SuggestedSolution

        Try
            ' Solutions that are not Included are skipped entirely, so an empty or all-excluded
            ' list returns True.
            For Each sol In SuggestedSolutions
                If sol.Included Then
                    If Not sol.Valid Then Return False
                    If Not sol.ValidBounds Then
                        sol.Valid = False
                        Return False
                    End If
                End If
            Next sol

            Return True

        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the Optimization's CheckUserSolutions first, then reads each included solution's
    ''' ConstraintFeasible. The answer therefore reflects whatever state that check leaves behind.
    ''' </summary>
    Public Function FeasibleUserSolutions() As Boolean
        Dim sol As SuggestedSolution
        Dim model As Optimization

        Try
            model = New Optimization(Me, Nothing)

            model.CheckUserSolutions()

            For Each sol In SuggestedSolutions
                If sol.Included Then
                    ' Only the INFEASIBLE value fails; any other ConstraintFeasible value lets the
                    ' loop continue.
                    If sol.ConstraintFeasible = SuggestedSolution.ConstraintFeasibleType.INFEASIBLE Then
                        Return False
                    End If
                End If
            Next sol

            Return True

        Catch e As Exception
            OptQuestEx.ShowException(e)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Unlike the Validate methods below, this one shows any exception instead of passing it to the
    ''' caller.
    ''' </summary>
    Public Sub ValidateProblem()

        Dim model As Optimization

        Try
            model = New Optimization(Me, Nothing)

            model.ValidateProblem()

        Catch e As Exception
            OptQuestEx.ShowException(e)
        End Try

    End Sub
    ''' <summary>
    ''' Any exception raised by the check, whether a COptQuestException or any other, is thrown
    ''' again, so the caller must handle it.
    ''' </summary>
    Public Sub ValidateConstraint(ByVal cons As Constraint)

        Dim model As Optimization

        Try
            model = New Optimization(Me, Nothing)

            model.CheckConstraint(cons)

        Catch e As COptQuestException

            Throw e

        Catch e As Exception

            Throw e

        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh Optimization and lets CheckObjective examine the given objective, passing any
    ''' exception on to the caller.
    ''' </summary>
    Public Sub ValidateObjective(ByVal obj As Objective)

        Dim model As Optimization

        Try
            model = New Optimization(Me, Nothing)

            model.CheckObjective(obj)

        Catch e As COptQuestException

            Throw e

        Catch e As Exception

            Throw e

        End Try

    End Sub

    ''' <summary>
    ''' Runs the same CheckUserSolutions as FeasibleUserSolutions, but it reports nothing itself and
    ''' passes exceptions on to the caller.
    ''' </summary>
    Public Sub ValidateUserSolutions()

        Dim model As Optimization

        Try
            model = New Optimization(Me, Nothing)

            model.CheckUserSolutions()

        Catch e As COptQuestException

            Throw e

        Catch e As Exception

            Throw e

        End Try

    End Sub

    ''' <summary>
    ''' Checks a single solution against this problem; errors propagate to the caller.
    ''' </summary>
    Public Sub ValidateUserSolution(ByVal userSol As SuggestedSolution)

        Dim model As Optimization

        Try
            model = New Optimization(Me, Nothing)

            model.CheckUserSolution(userSol)

        Catch e As COptQuestException

            Throw e

        Catch e As Exception

            Throw e

        End Try

    End Sub


    Public Function ValidOptions() As Boolean

        ' Running suggested solutions is switched off in Options when none is included. This
        ' change stays in Options after the call and may then be reported by Options.Modified.
        ' With no other stop rule left, the options are not valid.
        If Options.RunSuggestedSolutions AndAlso NumUserSolutions = 0 Then
            Options.RunSuggestedSolutions = False
            If Not Options.AutoStop AndAlso _
               Not Options.ManualStop AndAlso _
               Not Options.IterationCountStop Then
                Return False
            End If
        End If

        ' This point is reached when suggested solutions are included, when that option was off,
        ' or when a stop rule is still set; the answer then comes from Options.Valid.
        Return Options.Valid

    End Function

End Class
