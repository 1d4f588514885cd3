' Declares the designer-built part of a main window form: its menu items, toolbar buttons, image
' list, panel and tree view, plus the fields the form's other code shares. The constructor lets
' the designer build the controls first, then gives the form a fresh ProblemDefinition and an
' empty ExplorerNodeCollection. Dispose releases the designer's component container before the
' base form does its own cleanup.
Imports C1.Win.C1TrueDBGrid
Imports System.ComponentModel

Partial Public Class ExplorerForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_ProblemDefn = New ProblemDefinition
        ' The undo collection, Optimization and SimulationIF are left as Nothing, so any code that
        ' reads these three fields must allow for Nothing until they are assigned.
        m_undoStack = Nothing
        m_opt = Nothing
        m_simIF = Nothing

        m_Explorer = New ExplorerNodeCollection

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when disposing is True. When disposing is False, only the
        ' base class cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuClose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRun As System.Windows.Forms.MenuItem
    Friend WithEvents MenuStartOpt As System.Windows.Forms.MenuItem
    Friend WithEvents MenuStopOpt As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHelpTopics As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarMain As System.Windows.Forms.ToolBar
    Friend WithEvents NewButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents OpenButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents SaveButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CutButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents CopyButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents PasteButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents StartOptButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents StopOptButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents HelpBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageListToolBar As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents MenuView As System.Windows.Forms.MenuItem

#End Region
#Region "member variables "
    ''' <summary>
    ''' The constructor doesn't assign this, so a new form holds Nothing here until a path is set.
    ''' </summary>
    Protected m_CurrentFile As String

    Protected m_ProblemDefn As ProblemDefinition

    ' The Optimization engine
    Protected m_opt As Optimization
    Protected m_simIF As SimulationIF

    ' the undo management object
    Protected m_undoStack As UndoObjectCollection

    ' The current editing window
    Protected m_currentEditor As System.Windows.Forms.Form
    ''' <summary>
    ''' Typed as Object, so code reading it must cast it to whatever type the current editor works
    ''' on.
    ''' </summary>
    Protected m_currentEditorObject As Object


    Protected m_StartUpForm As StartUpForm
    Protected m_LoadFileForm As LoadingFileForm


    Protected m_Explorer As ExplorerNodeCollection

    ''' <summary>
    ''' None of these ten indices is set in the constructor. Each starts at 0, so they can't be told
    ''' apart until they are assigned.
    ''' </summary>
    Protected m_VariablesNodeIndex, _
                m_SuggestionsNodeIndex, _
                m_OutputsNodeIndex, _
                m_ConstraintsNodeIndex, _
                m_ObjectivesNodeIndex, _
                m_OptionsNodeIndex, _
                m_SolutionsNodeIndex, _
                m_PostOptNodeIndex, _
                m_AdvOptNodeIndex, _
                m_EFNodeIndex As Int32

    Protected m_VariableEditor As VariableForm
    Protected m_ConstraintEditor As ConstraintForm
    Protected m_ObjectiveEditor As ObjectiveEditor
    Protected m_SolutionEditor As SolutionEditorForm

    Protected m_CurrentNode As TreeNode

    ''' <summary>
    ''' This initializer runs before the constructor body, so the flag is False on every new form.
    ''' </summary>
    Protected m_deletingTreeNode As Boolean = False

    ''' <summary>
    ''' Neither value is set in the constructor, so the size starts as an empty Size and the width
    ''' starts at 0.
    ''' </summary>
    Protected m_childSize As Size
    Protected m_minChildWidth As Int32

#End Region

End Class
