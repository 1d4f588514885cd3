Imports System.Xml.Schema
Imports System.Xml.XPath

''' <summary>
''' Holds main-window placement and four recent-file entries. Nothing here loads or saves them.
''' </summary>
Public Class ConfigSettings
    Private _windowBounds As Rectangle
    Private _windowMaximized As Boolean
    Private _recentFile1 As String
    Private _recentFile2 As String
    Private _recentFile3 As String
    Private _recentFile4 As String


    Public Property WindowMaximized() As Boolean
        Get
            Return _windowMaximized
        End Get
        Set(ByVal value As Boolean)
            _windowMaximized = value
        End Set
    End Property

    ''' <summary>
    ''' Rectangle is a structure, so the getter returns a copy. Assign a whole new Rectangle to
    ''' change the stored bounds.
    ''' </summary>
    Public Property WindowBounds() As Rectangle
        Get
            Return _windowBounds
        End Get
        Set(ByVal value As Rectangle)
            _windowBounds = value
        End Set
    End Property

    ''' <summary>
    ''' Access this property to get or set the
    ''' most recently used file
    ''' </summary>
    ''' <value>String containing Most Recently Used file</value>
    ''' <remarks>This setting may be empty.</remarks>
    Public Property RecentFile1() As String
        Get
            Return _recentFile1
        End Get
        Set(ByVal value As String)
            _recentFile1 = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here keeps the four entries distinct or ordered.
    ''' </summary>
    Public Property RecentFile2() As String
        Get
            Return _recentFile2
        End Get
        Set(ByVal value As String)
            _recentFile2 = value
        End Set
    End Property

    Public Property RecentFile3() As String
        Get
            Return _recentFile3
        End Get
        Set(ByVal value As String)
            _recentFile3 = value
        End Set
    End Property

    Public Property RecentFile4() As String
        Get
            Return _recentFile4
        End Get
        Set(ByVal value As String)
            _recentFile4 = value
        End Set
    End Property

    ''' <summary>
    ''' Get the full path to the config file.
    ''' Config file path follows 
    ''' LOCALAPPDATA/Company/Product/Config.ini
    ''' </summary>
    Public Shared ReadOnly Property ConfigFilePath() As String
        Get
            ' Application.CompanyName and ProductName come from the assembly attributes, so
            ' changing either moves this path and leaves earlier settings behind.
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) _
                   & "\" & Application.CompanyName & "\" _
                   & Application.ProductName & "\Config.ini"
        End Get
    End Property

    ''' <summary>
    ''' Get the directory of the config file
    ''' </summary>
    Public Shared ReadOnly Property ConfigFileDirectory() As String
        Get
            ' Must stay equal to ConfigFilePath without the file name; change both together.
            Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) _
                   & "\" & Application.CompanyName & "\" _
                   & Application.ProductName
        End Get
    End Property
End Class
