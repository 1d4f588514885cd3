Partial Class ExplorerForm
    Inherits System.Windows.Forms.Form

#Region " Component Designer generated code "

    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents MenuItemCollapse As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExpand As System.Windows.Forms.MenuItem
    Friend WithEvents TreeContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSeparator3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSeparator4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRecentFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRecentFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRecentFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRecentFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewOutVars As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAddObjective As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAddConstraint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewSolutions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewObjectives As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewConstraints As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVeiwDecVars As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAddSuggSolution As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewSuggSol As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelpContents As System.Windows.Forms.MenuItem
    Friend WithEvents Separator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents UndoButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents AdvOptButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuStartAdvOpt As System.Windows.Forms.MenuItem
    Friend WithEvents UndoContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents UndoItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents UndoItem10 As System.Windows.Forms.MenuItem

#End Region
End Class
