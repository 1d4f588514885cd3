''' <summary>
''' Application level defaults for the AssemblyInfo settings
''' </summary>
Public Class AssemblyInfoDefaults

    ''' <summary>
    ''' Because these are Const values they can be passed straight to assembly attributes; the three
    ''' version strings are identical and should be kept in step when one changes.
    ''' </summary>
    Public Const AssemblyVersion As String = "4.04.00.0001"
    Public Const AssemblyFileVersion As String = "4.04.00.0001"
    Public Const AssemblyInformationalVersion As String = "4.04.00.0001"
    Public Const AssemblyConfiguration As String = "Debug"
    Public Const AssemblyCompany As String = "QualaVan Systems, Inc."
    Public Const AssemblyProduct As String = "OptQuest"
    Public Const AssemblyCopyright As String = "© 2009, Fenlevio Automation.  All Rights Reserved"
    Public Const AssemblyTrademark As String = ""
End Class
