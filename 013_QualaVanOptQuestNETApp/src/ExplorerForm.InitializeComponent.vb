Partial Public Class ExplorerForm

    ''' <summary>
    ''' The explorer window: an MDI container with the main menu, the toolbar, the tree of the
    ''' problem on the left beside a splitter, and the context menus of the tree and of Undo.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuNew = New System.Windows.Forms.MenuItem
        Me.MenuOpen = New System.Windows.Forms.MenuItem
        Me.MenuSave = New System.Windows.Forms.MenuItem
        Me.MenuSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuSeparator1 = New System.Windows.Forms.MenuItem
        Me.MenuPrint = New System.Windows.Forms.MenuItem
        Me.MenuSeparator2 = New System.Windows.Forms.MenuItem
        Me.MenuRecentFile1 = New System.Windows.Forms.MenuItem
        Me.MenuRecentFile2 = New System.Windows.Forms.MenuItem
        Me.MenuRecentFile3 = New System.Windows.Forms.MenuItem
        Me.MenuRecentFile4 = New System.Windows.Forms.MenuItem
        Me.MenuSeparator3 = New System.Windows.Forms.MenuItem
        Me.MenuClose = New System.Windows.Forms.MenuItem
        Me.MenuEdit = New System.Windows.Forms.MenuItem
        Me.MenuCut = New System.Windows.Forms.MenuItem
        Me.MenuCopy = New System.Windows.Forms.MenuItem
        Me.MenuPaste = New System.Windows.Forms.MenuItem
        Me.MenuSeparator4 = New System.Windows.Forms.MenuItem
        Me.MenuAdd = New System.Windows.Forms.MenuItem
        Me.MenuAddConstraint = New System.Windows.Forms.MenuItem
        Me.MenuAddObjective = New System.Windows.Forms.MenuItem
        Me.MenuAddSuggSolution = New System.Windows.Forms.MenuItem
        Me.MenuView = New System.Windows.Forms.MenuItem
        Me.MenuVeiwDecVars = New System.Windows.Forms.MenuItem
        Me.MenuViewOutVars = New System.Windows.Forms.MenuItem
        Me.MenuViewConstraints = New System.Windows.Forms.MenuItem
        Me.MenuViewObjectives = New System.Windows.Forms.MenuItem
        Me.MenuViewSuggSol = New System.Windows.Forms.MenuItem
        Me.MenuViewOptions = New System.Windows.Forms.MenuItem
        Me.MenuViewSolutions = New System.Windows.Forms.MenuItem
        Me.MenuRun = New System.Windows.Forms.MenuItem
        Me.MenuStartOpt = New System.Windows.Forms.MenuItem
        Me.MenuStopOpt = New System.Windows.Forms.MenuItem
        Me.MenuStartAdvOpt = New System.Windows.Forms.MenuItem
        Me.MenuHelp = New System.Windows.Forms.MenuItem
        Me.MenuHelpContents = New System.Windows.Forms.MenuItem
        Me.MenuHelpTopics = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuAbout = New System.Windows.Forms.MenuItem
        Me.ToolBarMain = New ExplorerToolBar
        Me.NewButton = New System.Windows.Forms.ToolBarButton
        Me.OpenButton = New System.Windows.Forms.ToolBarButton
        Me.SaveButton = New System.Windows.Forms.ToolBarButton
        Me.Separator1 = New System.Windows.Forms.ToolBarButton
        Me.CutButton = New System.Windows.Forms.ToolBarButton
        Me.CopyButton = New System.Windows.Forms.ToolBarButton
        Me.PasteButton = New System.Windows.Forms.ToolBarButton
        Me.Separator2 = New System.Windows.Forms.ToolBarButton
        Me.UndoButton = New System.Windows.Forms.ToolBarButton
        Me.Separator3 = New System.Windows.Forms.ToolBarButton
        Me.StartOptButton = New System.Windows.Forms.ToolBarButton
        Me.StopOptButton = New System.Windows.Forms.ToolBarButton
        Me.AdvOptButton = New System.Windows.Forms.ToolBarButton
        Me.Separator4 = New System.Windows.Forms.ToolBarButton
        Me.HelpBarButton = New System.Windows.Forms.ToolBarButton
        Me.ImageListToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UndoContextMenu = New System.Windows.Forms.ContextMenu
        Me.UndoItem1 = New System.Windows.Forms.MenuItem
        Me.UndoItem2 = New System.Windows.Forms.MenuItem
        Me.UndoItem3 = New System.Windows.Forms.MenuItem
        Me.UndoItem4 = New System.Windows.Forms.MenuItem
        Me.UndoItem5 = New System.Windows.Forms.MenuItem
        Me.UndoItem6 = New System.Windows.Forms.MenuItem
        Me.UndoItem7 = New System.Windows.Forms.MenuItem
        Me.UndoItem8 = New System.Windows.Forms.MenuItem
        Me.UndoItem9 = New System.Windows.Forms.MenuItem
        Me.UndoItem10 = New System.Windows.Forms.MenuItem
        Me.TreeContextMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItemExpand = New System.Windows.Forms.MenuItem
        Me.MenuItemCollapse = New System.Windows.Forms.MenuItem
        Me.MenuItemAddNew = New System.Windows.Forms.MenuItem
        Me.MenuItemDelete = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuEdit, Me.MenuView, Me.MenuRun, Me.MenuHelp})
        Me.MenuFile.Text = "&File"
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuNew, Me.MenuOpen, Me.MenuSave, Me.MenuSaveAs, Me.MenuSeparator1, Me.MenuPrint, Me.MenuSeparator2, Me.MenuRecentFile1, Me.MenuRecentFile2, Me.MenuRecentFile3, Me.MenuRecentFile4, Me.MenuSeparator3, Me.MenuClose})
        Me.MenuNew.Text = "&New"
        Me.MenuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.MenuOpen.Text = "&Open..."
        Me.MenuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.MenuSave.Text = "&Save"
        Me.MenuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.MenuSaveAs.Text = "Save &As..."
        Me.MenuSeparator1.Text = "-"
        Me.MenuPrint.Text = "&Print..."
        Me.MenuPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.MenuSeparator2.Text = "-"
        Me.MenuRecentFile1.Visible = False
        Me.MenuRecentFile2.Visible = False
        Me.MenuRecentFile3.Visible = False
        Me.MenuRecentFile4.Visible = False
        Me.MenuSeparator3.Text = "-"
        Me.MenuClose.Text = "E&xit"
        Me.MenuEdit.Text = "&Edit"
        Me.MenuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuCut, Me.MenuCopy, Me.MenuPaste, Me.MenuSeparator4, Me.MenuAdd})
        Me.MenuCut.Text = "Cu&t"
        Me.MenuCopy.Text = "&Copy"
        Me.MenuPaste.Text = "&Paste"
        Me.MenuSeparator4.Text = "-"
        Me.MenuAdd.Text = "&Add"
        Me.MenuAdd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAddConstraint, Me.MenuAddObjective, Me.MenuAddSuggSolution})
        Me.MenuAddConstraint.Text = "&Constraint"
        Me.MenuAddObjective.Text = "&Objective"
        Me.MenuAddSuggSolution.Text = "&Suggested Solution"
        Me.MenuView.Text = "&View"
        Me.MenuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuVeiwDecVars, Me.MenuViewOutVars, Me.MenuViewConstraints, Me.MenuViewObjectives, Me.MenuViewSuggSol, Me.MenuViewOptions, Me.MenuViewSolutions})
        Me.MenuViewSuggSol.Text = "Suggested Solutions"
        Me.MenuRun.Text = "&Run"
        Me.MenuRun.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuStartOpt, Me.MenuStopOpt, Me.MenuStartAdvOpt})
        Me.MenuStartOpt.Text = "&Start Optimization"
        Me.MenuStartOpt.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.MenuStopOpt.Text = "S&top Optimization"
        Me.MenuStartAdvOpt.Text = "&Refine Solutions"
        Me.MenuHelp.Text = "&Help"
        Me.MenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHelpContents, Me.MenuHelpTopics, Me.MenuItem3, Me.MenuAbout})
        Me.MenuHelpContents.Text = "&Contents"
        Me.MenuHelpTopics.Text = "&Help Topics"
        Me.MenuHelpTopics.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.MenuItem3.Text = "-"
        Me.MenuAbout.Text = "&About..."
        '
        'ToolBarMain
        '
        Me.ToolBarMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBarMain.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ToolBarMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.NewButton, Me.OpenButton, Me.SaveButton, Me.Separator1, Me.CutButton, Me.CopyButton, Me.PasteButton, Me.Separator2, Me.UndoButton, Me.Separator3, Me.StartOptButton, Me.StopOptButton, Me.AdvOptButton, Me.Separator4, Me.HelpBarButton})
        Me.ToolBarMain.ButtonSize = New System.Drawing.Size(60, 22)
        Me.ToolBarMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBarMain.DropDownArrows = True
        Me.ToolBarMain.ShowToolTips = True
        Me.ToolBarMain.Wrappable = False
        Me.NewButton.Text = "New"
        Me.NewButton.ToolTipText = "New"
        Me.OpenButton.Text = "Open"
        Me.OpenButton.ToolTipText = "Open"
        Me.SaveButton.Text = "Save"
        Me.SaveButton.ToolTipText = "Save"
        Me.Separator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.CutButton.Text = "Cut"
        Me.CutButton.ToolTipText = "Cut"
        Me.CopyButton.Text = "Copy"
        Me.CopyButton.ToolTipText = "Copy"
        Me.PasteButton.Text = "Paste"
        Me.PasteButton.ToolTipText = "Paste"
        Me.Separator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.UndoButton.Text = "Undo"
        Me.UndoButton.ToolTipText = "Undo"
        Me.UndoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.UndoButton.DropDownMenu = Me.UndoContextMenu
        Me.Separator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.StartOptButton.Text = "Start"
        Me.StartOptButton.ToolTipText = "Start Optimization"
        Me.StopOptButton.Text = "Stop"
        Me.StopOptButton.ToolTipText = "Stop Optimization"
        Me.AdvOptButton.Text = "Refine"
        Me.AdvOptButton.ToolTipText = "Refine Solutions"
        Me.Separator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.HelpBarButton.Text = "Help"
        Me.HelpBarButton.ToolTipText = "Help"
        Me.ImageListToolBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        '
        'UndoContextMenu
        '
        Me.UndoContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UndoItem1, Me.UndoItem2, Me.UndoItem3, Me.UndoItem4, Me.UndoItem5, Me.UndoItem6, Me.UndoItem7, Me.UndoItem8, Me.UndoItem9, Me.UndoItem10})
        '
        'TreeContextMenu
        '
        Me.TreeContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemExpand, Me.MenuItemCollapse, Me.MenuItemAddNew, Me.MenuItemDelete})
        Me.MenuItemExpand.Text = "Expand"
        Me.MenuItemCollapse.Text = "Collapse"
        Me.MenuItemAddNew.Text = "Add New"
        Me.MenuItemDelete.Text = "Delete"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Width = 220
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ContextMenu = Me.TreeContextMenu
        Me.TreeView1.ImageList = Me.ImageList1
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter1.Width = 4
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Height = 0
        Me.Panel2.Visible = False
        '
        'ExplorerForm
        '
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ToolBarMain)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu
        Me.Name = "ExplorerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' The toolbar leaves the focus where it is when clicked, as the Windows toolbar does (Mono's
    ''' takes it, and the active window then has no active control for Cut, Copy and Paste).
    ''' </summary>
    Private Class ExplorerToolBar
        Inherits System.Windows.Forms.ToolBar

        ''' <summary>
        ''' Runs when InitializeComponent creates ToolBarMain, so the style is set before the
        ''' toolbar is docked and added to the form's controls.
        ''' </summary>
        Public Sub New()
            ' Clearing Selectable keeps the toolbar out of focus changes, including Tab
            ' navigation, so the active MDI child keeps its active control.
            SetStyle(ControlStyles.Selectable, False)
        End Sub

    End Class

End Class
