''' <summary>
''' Reuses OptionsForm as is, passing the owning ExplorerForm through and giving MyStrings its own
''' name string.
''' </summary>
Public Class ArenaOptionsForm
    Inherits OptionsForm

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New(parent)
    End Sub

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaOptionsFormStrings"
        End Get
    End Property


End Class
