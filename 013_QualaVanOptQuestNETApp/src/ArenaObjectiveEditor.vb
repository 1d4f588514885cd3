''' <summary>
''' Reuses ObjectiveEditor as is, passing the owning ExplorerForm through and overriding MyStrings
''' with a fixed name string.
''' </summary>
Public Class ArenaObjectiveEditor
    Inherits ObjectiveEditor

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New(parent)
    End Sub


    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaConstraintFormStrings"
        End Get
    End Property
End Class
