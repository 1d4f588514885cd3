Imports System.Windows.Forms

' The explorer window of the program, started as ExplorerForm_Load starts it (connection to the
' simulation program) but for the single-instance check, which ends the whole process when another
' test host runs. Its menus run the program's own commands.
Public Class StudyExplorer
    Inherits ArenaExplorerForm

    Public Frontier As EfficientFrontierForm

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        InitForm()
        m_simIF = New SimulationIF(m_ProblemDefn)
        m_simIF.Connect()
    End Sub

    Public ReadOnly Property Problem() As ProblemDefinition
        Get
            Return m_ProblemDefn
        End Get
    End Property

    Protected Overrides Function CreateEfficientFrontierForm(ByVal opt As Optimization) As EfficientFrontierForm
        Frontier = MyBase.CreateEfficientFrontierForm(opt)
        Return Frontier
    End Function

    ''' <summary>The menu item of the main menu under the given titles, e.g. "&amp;Edit", "&amp;Copy".</summary>
    Public Function MenuItem(ByVal ParamArray path As String()) As MenuItem
        Dim items As Menu.MenuItemCollection = Me.Menu.MenuItems
        Dim found As MenuItem = Nothing
        For Each title As String In path
            found = Nothing
            For Each item As MenuItem In items
                If item.Text.Replace("&", "") = title Then found = item
            Next
            items = found.MenuItems
        Next
        Return found
    End Function

    ''' <summary>The first grid of a form.</summary>
    Public Shared Function GridOf(ByVal parent As Control) As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        For Each c As Control In parent.Controls
            If TypeOf c Is C1.Win.C1TrueDBGrid.C1TrueDBGrid Then Return CType(c, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            Dim inner As C1.Win.C1TrueDBGrid.C1TrueDBGrid = GridOf(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

End Class
