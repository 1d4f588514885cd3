Imports com.qualavan.optquest

''' <summary>
''' Shows errors to the user. With ShowDebug set, the message of an unexpected exception carries
''' its stack trace.
''' </summary>
Public Module OptQuestEx

    Private m_ShowDebug As Boolean = False

    Public Property ShowDebug() As Boolean
        Get
            Return m_ShowDebug
        End Get
        Set(ByVal value As Boolean)
            m_ShowDebug = value
        End Set
    End Property

    Public Sub ShowException(ByVal ex As Exception)
        Dim text As String = ex.Message
        If m_ShowDebug Then text = text & vbNewLine & ex.StackTrace
        Console.Error.WriteLine(ex.ToString())
        MessageBox.Show(text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Sub ShowOQExException(ByVal ex As COptQuestException)
        Console.Error.WriteLine(ex.ToString())
        MessageBox.Show(ex.Description, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Module
