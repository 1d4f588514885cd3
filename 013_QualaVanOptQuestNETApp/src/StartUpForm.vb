Imports System.IO

Public Class StartUpForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts False and is only set True by the New button; nothing resets it.
    ''' </summary>
    Private _createNewFile As Boolean
    Private _filePath As String
    Private _demoVersion As Boolean

    Public Sub New(ByVal parent As ExplorerForm)
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = parent

        _createNewFile = False
        _filePath = ""
        _demoVersion = False
    End Sub

    Public ReadOnly Property CreateNewFile() As Boolean
        Get
            Return _createNewFile
        End Get
    End Property
    Public ReadOnly Property FilePath() As String
        Get
            Return _filePath
        End Get
    End Property

    ''' <summary>
    ''' Only Load reads this, so a change after the form loads has no effect on the labels.
    ''' </summary>
    Public Property DemoVersion() As Boolean
        Get
            Return _demoVersion
        End Get
        Set(ByVal Value As Boolean)
            _demoVersion = Value
        End Set
    End Property

    Public Sub ResizeForm(ByVal size As Size)
        Me.Size = size
    End Sub

    ''' <summary>
    ''' The form's size is copied from the parent's ChildSize, and the recent-file links are filled
    ''' before the demo labels are toggled.
    ''' </summary>
    Private Sub StartUpForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim parentForm As ExplorerForm = CType(Me.MdiParent, ExplorerForm)
        ResizeForm(parentForm.ChildSize)

        FillRecentFileList()

        If Me.DemoVersion Then
            Label1.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            ' Demo mode also moves the logo to (16, 16); the non-demo branch leaves the logo where
            ' the designer placed it.
            QualaVanLogo.Location = New System.Drawing.Point(16, 16)
        Else
            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Each of the four recent slots becomes a link only if its path is non-empty and the file
    ''' still exists; otherwise that link is hidden. An empty first slot hides the whole recent
    ''' group, while the later slots are still checked. An exception shows its message and leaves
    ''' any remaining links unchanged.
    ''' </summary>
    Private Sub FillRecentFileList()
        Try
            Dim s As String = RecentFileClass.RecentFile1
            Dim FI As FileInfo
            If s.Length > 0 Then
                FI = New FileInfo(s)
                If FI.Exists Then
                    LinkFile1.Text = s
                Else
                    LinkFile1.Hide()
                End If
            Else
                GroupRecent.Hide()
            End If
            s = RecentFileClass.RecentFile2
            If s.Length > 0 Then
                FI = New FileInfo(s)
                If FI.Exists Then
                    LinkFile2.Text = s
                Else
                    LinkFile2.Hide()
                End If
            Else
                LinkFile2.Hide()
            End If
            s = RecentFileClass.RecentFile3
            If s.Length > 0 Then
                FI = New FileInfo(s)
                If FI.Exists Then
                    LinkFile3.Text = s
                Else
                    LinkFile3.Hide()
                End If
            Else
                LinkFile3.Hide()
            End If
            s = RecentFileClass.RecentFile4
            If s.Length > 0 Then
                FI = New FileInfo(s)
                If FI.Exists Then
                    LinkFile4.Text = s
                Else
                    LinkFile4.Hide()
                End If
            Else
                LinkFile4.Hide()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel leaves _filePath as it was and skips StartupComplete. The dialog is disposed in
    ''' Finally, even if showing it throws.
    ''' </summary>
    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBrowse.Click
        Dim result As DialogResult
        Dim f As OpenFileDialog = Nothing
        Dim parentForm As ExplorerForm
        Try
            f = New OpenFileDialog

            ' The .opt entry comes first, so it is the filter the dialog selects initially.
            f.Filter = "opt files (*.opt)|*.opt|All files (*.*)|*.*"
            result = f.ShowDialog()
            If result = DialogResult.OK Then
                _filePath = f.FileName
                parentForm = CType(Me.MdiParent, ExplorerForm)
                parentForm.StartupComplete()
            End If
        Catch ex As Exception
            OptQuestEx.ShowException(ex)
        Finally
            If f IsNot Nothing Then
                f.Dispose()
            End If
        End Try
    End Sub

    Private Sub NewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewButton.Click
        Dim parentForm As ExplorerForm
        ' _filePath is left untouched, so this flag alone marks the new-file choice.
        _createNewFile = True
        parentForm = CType(Me.MdiParent, ExplorerForm)
        parentForm.StartupComplete()
    End Sub

    Private Sub QualaVanLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles QualaVanLink.LinkClicked
        Dim target As String
        e.Link.Visited = True
        target = "http://www.qualavan.example"
        ' Passing a web address to Process.Start hands it to the system's default handler,
        ' normally the browser.
        Process.Start(target)
    End Sub

    ''' <summary>
    ''' The link text is the full path stored by FillRecentFileList. The file's existence was
    ''' checked only at load time, not when the link is clicked.
    ''' </summary>
    Private Sub LinkFile1_LinkClicked_1(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkFile1.LinkClicked
        Dim parentForm As ExplorerForm
        _filePath = LinkFile1.Text
        parentForm = CType(Me.MdiParent, ExplorerForm)
        parentForm.StartupComplete()
    End Sub

    Private Sub LinkFile2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkFile2.LinkClicked
        Dim parentForm As ExplorerForm
        _filePath = LinkFile2.Text
        parentForm = CType(Me.MdiParent, ExplorerForm)
        parentForm.StartupComplete()
    End Sub

    Private Sub LinkFile3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkFile3.LinkClicked
        Dim parentForm As ExplorerForm
        _filePath = LinkFile3.Text
        parentForm = CType(Me.MdiParent, ExplorerForm)
        parentForm.StartupComplete()
    End Sub

    Private Sub LinkFile4_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkFile4.LinkClicked
        Dim parentForm As ExplorerForm
        _filePath = LinkFile4.Text
        parentForm = CType(Me.MdiParent, ExplorerForm)
        parentForm.StartupComplete()
    End Sub
End Class
