''' <summary>
''' Reuses DisplayOneSolutionForm as is. The owner, problem definition, solution number and
''' Optimization go straight to the base constructor, and MyStrings returns a name string of its
''' own.
''' </summary>
Public Class ArenaDisplayOneSolutionForm
    Inherits DisplayOneSolutionForm

    Public Sub New(ByVal parent As ExplorerForm, ByVal problem As ProblemDefinition, ByVal solution As Integer, ByVal opt As Optimization)
        MyBase.New(parent, problem, solution, opt)
    End Sub

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaDisplayOneSolutionFormStrings"
        End Get
    End Property
End Class
