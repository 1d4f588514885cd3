' Opens the application's compiled HTML Help file, either at a topic picked from the calling
' form's type or at its default page. Init must run first: it builds the help path from the
' startup folder and records whether the file exists. Until Init runs, the Shared flag is False,
' so ShowHelp and ShowContents return without doing anything. Errors are shown through
' OptQuestEx.ShowException and are not rethrown to the caller.
Imports QualaVan.OptQuestNET

Public Class OQHelp
    ''' <summary>
    ''' Set only by Init; empty until then, so no help call is made before Init.
    ''' </summary>
    Private Shared _HelpPath As String
    ''' <summary>
    ''' Gate checked by both display methods; False by default and whenever the help file is absent.
    ''' </summary>
    Private Shared _HelpEnabled As Boolean

    Private Const CONTENTS As String = "Introduction_to_OptQuest_for_Arena.htm"
    Private Const STARTUPHELP As String = "Starting_OptQuest.htm"
    Private Const VARIABLELISTHELP As String = "Controls.htm"
    Private Const OUTPUTVARIABLELISTHELP As String = "Responses.htm"
    Private Const CONSTRAINTLISTHELP As String = "Constraints_window.htm"
    Private Const OBJECTIVELISTHELP As String = "Objectives_Summary.htm"
    Private Const SUGGESTEDSOLUTIONSHELP As String = "Suggested_solutions_window.htm"
    Private Const EDITSUGGESTEDSOLEHELP As String = "Solution_Editor.htm"
    Private Const OPTIONSHELP As String = "Options_Form.htm"
    Private Const SOLUTIONHELP As String = "Optimization_Progress.htm"
    Private Const POSTOPTIMIZATIONHELP As String = "Best_Solutions.htm"
    Private Const DISPLAYONESOLUTIONHELP As String = "Solution_Details.htm"
    Private Const VARIABLEHELP As String = "Control_Editor.htm"
    Private Const CONSTRAINTHELP As String = "Constraint_Editor.htm"
    Private Const OBJECTIVEHELP As String = "Objective_Editor.htm"
    Private Const REFINESOLUTIONSHELP As String = "Refine_Solutions.htm"
    Private Const ADDREPLICATIONSHELP As String = "Progress_of_Additional_Replications.htm"
    Private Const RANKSELECTHELP As String = "Progress_of_Rank_and_Select.htm"

    ''' <summary>
    ''' Calling Init again re-checks the file, so help is turned on or off by whether the file
    ''' exists at that moment.
    ''' </summary>
    Public Shared Sub Init()
        _HelpPath = Application.StartupPath & "\ArenaOptquest.chm"
        Dim myFile As New System.IO.FileInfo(_HelpPath)
        If myFile.Exists Then
            _HelpEnabled = True
        Else
            _HelpEnabled = False
        End If

    End Sub

    ''' <summary>
    ''' The form's runtime type picks the topic page, and the first matching TypeOf test wins. If
    ''' one form class derives from another listed here, the order of these tests decides which page
    ''' it gets.
    ''' </summary>
    Public Shared Sub ShowHelp(ByVal theForm As Form)
        Dim theHelp As String
        Try
            If theForm Is Nothing Then Exit Sub
            If Not _HelpEnabled Then Exit Sub

            If TypeOf theForm Is StartUpForm Then
                theHelp = STARTUPHELP
            ElseIf TypeOf theForm Is VariableListForm Then
                theHelp = VARIABLELISTHELP
            ElseIf TypeOf theForm Is OutputVariableListForm Then
                theHelp = OUTPUTVARIABLELISTHELP
            ElseIf TypeOf theForm Is ConstraintListForm Then
                theHelp = CONSTRAINTLISTHELP
            ElseIf TypeOf theForm Is ObjectiveListForm Then
                theHelp = OBJECTIVELISTHELP
            ElseIf TypeOf theForm Is SuggestedSolutionsForm Then
                theHelp = SUGGESTEDSOLUTIONSHELP
            ElseIf TypeOf theForm Is SolutionEditorForm Then
                theHelp = EDITSUGGESTEDSOLEHELP
            ElseIf TypeOf theForm Is OptionsForm Then
                theHelp = OPTIONSHELP
            ElseIf TypeOf theForm Is SolutionForm Then
                theHelp = SOLUTIONHELP
            ElseIf TypeOf theForm Is PostOptimizationForm Then
                theHelp = POSTOPTIMIZATIONHELP
            ElseIf TypeOf theForm Is DisplayOneSolutionForm Then
                theHelp = DISPLAYONESOLUTIONHELP
            ElseIf TypeOf theForm Is VariableForm Then
                theHelp = VARIABLEHELP
            ElseIf TypeOf theForm Is ObjectiveEditor Then
                theHelp = OBJECTIVEHELP
            ElseIf TypeOf theForm Is ConstraintForm Then
                theHelp = CONSTRAINTHELP
            ElseIf TypeOf theForm Is AdvancedOptimizationForm Then
                theHelp = REFINESOLUTIONSHELP
            ElseIf TypeOf theForm Is AddReplicationsForm Then
                theHelp = ADDREPLICATIONSHELP
            ElseIf TypeOf theForm Is RankAndSelectForm Then
                theHelp = RANKSELECTHELP
            Else
                ' Any form not listed falls back to the startup topic rather than showing nothing.
                theHelp = STARTUPHELP
            End If

            ' HelpNavigator.Topic opens the named page inside the help file, with the form as the
            ' owner of the help window.
            Help.ShowHelp(theForm, _HelpPath, HelpNavigator.Topic, theHelp)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help file at its own default page, using the same null and enabled checks as
    ''' ShowHelp.
    ''' </summary>
    Public Shared Sub ShowContents(ByVal theForm As Form)
        Try
            If theForm Is Nothing Then Exit Sub
            If Not _HelpEnabled Then Exit Sub

            Help.ShowHelp(theForm, _HelpPath)
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub

End Class
