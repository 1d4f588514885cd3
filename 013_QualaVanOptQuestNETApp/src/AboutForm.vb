' Shows an about dialog titled with the application's product name, whose labels join localized
' prefixes from an embedded string resource with the application version and the optimization
' engine's version.
Imports com.qualavan.optquest
Imports System.Resources

Public Class AboutForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = Application.ProductName

    End Sub

#End Region

    ''' <summary>
    ''' Overridable so a derived form can supply another resource base name; it is looked up in the
    ''' assembly of the form's runtime type.
    ''' </summary>
    Protected Overridable ReadOnly Property MyStrings() As String
        Get
            Return "QualaVan.OptQuestNETApp.AboutFormStrings"
        End Get
    End Property

    Private Sub QualaVanLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles QualaVanLink.LinkClicked
        e.Link.Visited = True
        Dim url As String = "http://www.qualavan.com"
        ' Hands the address to the shell, which opens it in the default browser.
        Process.Start(url)
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub

    Private Sub AboutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim res As ResourceManager
        Dim version_object As COptQuestOptimization
        version_object = New COptQuestOptimization
        res = New ResourceManager(MyStrings, Me.GetType().Assembly)

        ' GetString returns Nothing for a missing key, so only the version would show.
        LblVersion.Text = res.GetString("STR_VERSION") & " " & Application.ProductVersion
        LblEngineVersion.Text = res.GetString("STR_ENGINEVERSION") & " " & COptQuestOptimization.GetVersion()
    End Sub
End Class
