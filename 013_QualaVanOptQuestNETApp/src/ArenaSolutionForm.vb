''' <summary>
''' Specializes SolutionForm only by returning its own resource base name from MyStrings. The
''' constructor hands the parent ExplorerForm straight to the base constructor.
''' </summary>
Public Class ArenaSolutionForm
    Inherits Optquestnetapp.SolutionForm

#Region " Public constructors "

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New(parent)
    End Sub

#End Region

#Region " Private properties "

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaSolutionFormStrings"
        End Get
    End Property

#End Region

End Class
