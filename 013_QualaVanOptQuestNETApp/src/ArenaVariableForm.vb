' Sets the titles of the single-or-multiple variable editing form from a string resource. When
' m_varList is Nothing it edits one variable, so the title adds that variable's simulation
' category and the name label is replaced. Otherwise it shows a plural title.
Imports QualaVan.OptQuestNET

Public Class ArenaVariableForm
    Inherits VariableForm

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New(parent)
    End Sub
#End Region

    Protected Overrides ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.ArenaVariableFormStrings"
        End Get
    End Property

    Protected Overrides Sub SetSimulationSpecificFields()

        Try
            Dim sMyStrings As System.Resources.ResourceManager
            sMyStrings = New System.Resources.ResourceManager(MyStrings, Me.GetType().Assembly)
            ' The base setup runs first, so the labels assigned below are the last values this
            ' method writes.
            MyBase.SetSimulationSpecificFields()
            If (m_varList Is Nothing) Then
                LabelTitle.Text = sMyStrings.GetString("STR_CONTROL") & " " & m_var.SimulationVar.Category
                NameLbl.Text = sMyStrings.GetString("STR_CONTROLNAME")
            Else
                LabelTitle.Text = sMyStrings.GetString("STR_CONTROLS")
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        End Try
    End Sub
End Class
