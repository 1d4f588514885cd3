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

    ''' <summary>A left click at the point of the control, as its window gets it from the mouse.</summary>
    Public Shared Sub Click(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim point As New IntPtr((y << 16) Or x)
        wndProc.Invoke(c, New Object() {Message.Create(c.Handle, &H201, New IntPtr(1), point)})
        wndProc.Invoke(c, New Object() {Message.Create(c.Handle, &H202, IntPtr.Zero, point)})
    End Sub

    ''' <summary>A left click in the middle of a cell of the grid (a row of its view, a column of its table).</summary>
    Public Shared Sub ClickCell(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal row As Integer, ByVal col As Integer)
        Dim cell As System.Drawing.Rectangle = grid.GetCellDisplayRectangle(col, row, False)
        Click(grid, cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2)
    End Sub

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
