''' <summary>
''' An MDI child form shown while a file loads: it displays the file's path and exposes a delegate
''' through which the loader posts status text. A Cancel click is passed on to the parent
''' ExplorerForm's StopFileLoad.
''' </summary>
Public Class LoadingFileForm

    Private _filePath As String

    Public Sub New(ByVal parent As ExplorerForm, ByVal filepath As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        MdiParent = parent
        _filePath = filepath
    End Sub

    Public ReadOnly Property StatusDisplay() As UpdateStatus
        Get
            ' Returns a delegate bound to this form's MyUpdateStatus, so a loader can report
            ' progress without referring to the form type.
            Return AddressOf MyUpdateStatus
        End Get
    End Property

    Public Delegate Sub UpdateStatus(ByVal statusText As String)

    Public Sub ResizeForm(ByVal size As Size)
        Me.Size = size
    End Sub


    Private Sub LoadingFileForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim frmParent As ExplorerForm = MdiParent
        ResizeForm(frmParent.ChildSize)

        LblLoading.Text &= _filePath


    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Dim explorerForm As ExplorerForm = CType(MdiParent, ExplorerForm)

        explorerForm.StopFileLoad()

    End Sub

    Public Sub MyUpdateStatus(ByVal statusText As String)
        Try
            LabelStatus.Text = statusText
            ' DoEvents handles pending window messages, so the label repaints and a Cancel click
            ' can be handled during a long load.
            Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

End Class
