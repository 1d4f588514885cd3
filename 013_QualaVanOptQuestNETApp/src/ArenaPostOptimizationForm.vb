''' <summary>
''' Arena variant of the post-optimization form that uses its own string resources and hides the
''' update-model button after the base form is set up.
''' </summary>
Public Class ArenaPostOptimizationForm
    Inherits PostOptimizationForm

    Public Sub New(ByVal parent As ExplorerForm, ByVal problem As ProblemDefinition, ByVal opt As Optimization)
        MyBase.New(parent, problem, opt)
    End Sub

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaPostOptimizationFormStrings"
        End Get
    End Property

    Protected Overrides Sub InitForm()
        MyBase.InitForm()
        BtnUpdateModel.Visible = False
    End Sub

End Class
