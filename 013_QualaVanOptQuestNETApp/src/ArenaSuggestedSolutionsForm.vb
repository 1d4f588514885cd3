''' <summary>
''' Differs from its base suggested-solutions form only in naming a separate string resource set;
''' the explorer parent passes straight to the base constructor.
''' </summary>
Public Class ArenaSuggestedSolutionsForm
    Inherits QualaVan.OptQuestNETApp.SuggestedSolutionsForm

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New(parent)
    End Sub

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaSuggestedSolutionsFormStrings"
        End Get
    End Property

End Class
