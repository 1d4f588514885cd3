''' <summary>
''' The four most recently used study files, the most recent first.
''' </summary>
Public Class RecentFileClass

    Public Const MaxFiles As Integer = 4

    Private Shared m_Files As New List(Of String)

    ''' <summary>
    ''' Puts the file at the top of the list; a file already listed moves up, and empty names are
    ''' ignored.
    ''' </summary>
    Public Shared Sub Add(ByVal filePath As String)
        If filePath Is Nothing OrElse filePath.Trim().Length = 0 Then Return
        For i As Integer = m_Files.Count - 1 To 0 Step -1
            If String.Compare(m_Files(i), filePath, True) = 0 Then m_Files.RemoveAt(i)
        Next
        m_Files.Insert(0, filePath)
        If m_Files.Count > MaxFiles Then m_Files.RemoveAt(MaxFiles)
    End Sub

    Public Shared ReadOnly Property FileCount() As Integer
        Get
            Return m_Files.Count
        End Get
    End Property

    Private Shared Function FileAt(ByVal index As Integer) As String
        If index < m_Files.Count Then Return m_Files(index)
        Return ""
    End Function

    Public Shared ReadOnly Property RecentFile1() As String
        Get
            Return FileAt(0)
        End Get
    End Property

    Public Shared ReadOnly Property RecentFile2() As String
        Get
            Return FileAt(1)
        End Get
    End Property

    Public Shared ReadOnly Property RecentFile3() As String
        Get
            Return FileAt(2)
        End Get
    End Property

    Public Shared ReadOnly Property RecentFile4() As String
        Get
            Return FileAt(3)
        End Get
    End Property

End Class
