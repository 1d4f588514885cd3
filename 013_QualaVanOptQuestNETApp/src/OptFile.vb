Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Reads and writes the study file (the problem definition serialised as XML) and the
''' configuration file (recent files and window placement, as XML).
''' </summary>
Public Class OptFile

    ''' <summary>
    ''' True when the file starts as an XML document; older study files are plain text.
    ''' </summary>
    Public Shared Function IsXMLFormat(ByVal filePath As String) As Boolean
        ' Peek reads the next character without consuming it, and the loop consumes only
        ' whitespace, so a file that begins with blank lines or spaces before "<" still counts as
        ' XML. Peek returns -1 at end of stream, so an empty or all-whitespace file gives False.
        Using reader As New StreamReader(filePath)
            Dim c As Integer = reader.Peek()
            While c >= 0 AndAlso Char.IsWhiteSpace(ChrW(c))
                reader.Read()
                c = reader.Peek()
            End While
            Return c = AscW("<"c)
        End Using
    End Function

    Public Shared Sub ReadOptFile(ByVal filePath As String, ByRef problem As ProblemDefinition)
        ' XmlSerializer writes and reads public read/write properties only; members marked
        ' XmlIgnore, such as Modified and OptQuestVar on OutputVariable, come back at their
        ' defaults after loading.
        Dim serializer As New XmlSerializer(GetType(ProblemDefinition))
        Using reader As New StreamReader(filePath)
            ' problem is ByRef, so the caller's reference is replaced by the newly deserialized
            ' object rather than filled in place.
            problem = CType(serializer.Deserialize(reader), ProblemDefinition)
        End Using
    End Sub

    Public Shared Sub WriteOptFile(ByVal filePath As String, ByVal problem As ProblemDefinition)
        Dim serializer As New XmlSerializer(GetType(ProblemDefinition))
        ' A StreamWriter opened on a path overwrites any existing file there.
        Using writer As New StreamWriter(filePath)
            serializer.Serialize(writer, problem)
        End Using
    End Sub

    ''' <summary>
    ''' Fills the settings from the configuration file; a missing file leaves them as they are.
    ''' </summary>
    Public Shared Sub ReadConfigFile(ByVal settings As ConfigSettings)
        If Not File.Exists(ConfigSettings.ConfigFilePath) Then Return
        Try
            Dim doc As New XmlDocument()
            doc.Load(ConfigSettings.ConfigFilePath)
            Dim root As XmlNode = doc.DocumentElement
            settings.RecentFile1 = NodeText(root, "RecentFile1")
            settings.RecentFile2 = NodeText(root, "RecentFile2")
            settings.RecentFile3 = NodeText(root, "RecentFile3")
            settings.RecentFile4 = NodeText(root, "RecentFile4")
            ' Only the exact text "True" sets the flag. WriteConfigFile writes Boolean.ToString,
            ' which is "True" or "False", so the round trip holds; a missing node reads as "" and
            ' gives False.
            settings.WindowMaximized = (NodeText(root, "WindowMaximized") = "True")
            ' The bounds are stored as X,Y,Width,Height, so "10,20,800,600" becomes Rectangle(10,
            ' 20, 800, 600). A missing node gives "", which splits into one element, so the length
            ' test skips it and the old bounds stay.
            Dim b() As String = NodeText(root, "WindowBounds").Split(","c)
            If b.Length = 4 Then
                settings.WindowBounds = New Rectangle(CInt(b(0)), CInt(b(1)), CInt(b(2)), CInt(b(3)))
            End If
        Catch ex As XmlException
            ' An unreadable file is treated as missing.
        End Try
    End Sub

    Public Shared Sub WriteConfigFile(ByVal settings As ConfigSettings)
        ' CreateDirectory does nothing when the folder already exists; doc.Save would fail if the
        ' folder were absent.
        Directory.CreateDirectory(ConfigSettings.ConfigFileDirectory)
        Dim doc As New XmlDocument()
        Dim root As XmlElement = doc.CreateElement("Config")
        doc.AppendChild(root)
        AddNode(root, "RecentFile1", settings.RecentFile1)
        AddNode(root, "RecentFile2", settings.RecentFile2)
        AddNode(root, "RecentFile3", settings.RecentFile3)
        AddNode(root, "RecentFile4", settings.RecentFile4)
        AddNode(root, "WindowMaximized", settings.WindowMaximized.ToString())
        Dim r As Rectangle = settings.WindowBounds
        ' The order here must match the order in which ReadConfigFile splits and parses the values
        ' back.
        AddNode(root, "WindowBounds", r.X & "," & r.Y & "," & r.Width & "," & r.Height)
        doc.Save(ConfigSettings.ConfigFilePath)
    End Sub

    Private Shared Function NodeText(ByVal root As XmlNode, ByVal name As String) As String
        ' A bare name is an XPath relative to root, so only a direct child with exactly that name
        ' matches.
        Dim node As XmlNode = root.SelectSingleNode(name)
        If node Is Nothing Then Return ""
        Return node.InnerText
    End Function

    Private Shared Sub AddNode(ByVal root As XmlElement, ByVal name As String, ByVal value As String)
        Dim node As XmlElement = root.OwnerDocument.CreateElement(name)
        ' A Nothing value is written as empty text, so every element is always present in the
        ' file.
        node.InnerText = If(value, "")
        root.AppendChild(node)
    End Sub

End Class
